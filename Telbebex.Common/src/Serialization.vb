Imports System.IO

''' <summary>
''' Keeps the state of a screen's controls between sessions, one file per screen under the active
''' user's folder: a form's bounds, a check or radio box, a combo's selection, a text box's text, a
''' splitter's position, and the Tag of a tree view or button (the callers carry values in it).
''' </summary>
Public Class Serialization

    ''' <summary>
    ''' These three fields make up the folder in FilePath, so Restore finds a file only if they
    ''' match the values at Save time.
    ''' </summary>
    Public Shared SerializationIndex As Integer
    Public Shared SerializationFolder As String = String.Empty
    Public Shared DatabaseName As String = String.Empty
    ''' <summary>
    ''' When False, Save and Restore return at once without touching any file.
    ''' </summary>
    Public Shared IsSerializationEnabled As Boolean = True

    ''' <summary>
    ''' Stores one list of strings per flattened object, by position. Restore must therefore get the
    ''' same objects in the same order, or values land on the wrong controls.
    ''' </summary>
    Public Shared Sub Save(ByVal fileName As String, ByVal ParamArray objects() As Object)
        If Not IsSerializationEnabled Then Exit Sub
        Try
            Dim values As New List(Of List(Of String))
            For Each obj As Object In Flatten(objects)
                values.Add(New List(Of String)(ReadState(obj)))
            Next
            ' CreateDirectory builds the whole folder chain on first save and does nothing if it
            ' already exists.
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath(fileName)))
            File.WriteAllText(FilePath(fileName), XMLSerialize(values))
        Catch ex As Exception
            WriteError(ex, "Serialization.Save")
        End Try
    End Sub

    Public Shared Sub Restore(ByVal fileName As String, ByVal ParamArray objects() As Object)
        ' Without a saved file, the controls keep their current values.
        If Not IsSerializationEnabled OrElse Not File.Exists(FilePath(fileName)) Then Exit Sub
        Try
            Dim values As List(Of List(Of String)) = XMLDeserialize(Of List(Of List(Of String)))(File.ReadAllText(FilePath(fileName)))
            Dim list As List(Of Object) = Flatten(objects)
            ' Pairs entries only up to the shorter count, so controls added at the end keep their
            ' values and extra saved entries are ignored.
            For i As Integer = 0 To Math.Min(values.Count, list.Count) - 1
                WriteState(list(i), values(i).ToArray())
            Next
        Catch ex As Exception
            WriteError(ex, "Serialization.Restore")
        End Try
    End Sub

    ''' <summary>
    ''' Builds
    ''' SerializationFolder\Serialization\&lt;DatabaseName&gt;_&lt;SerializationIndex&gt;\fileName;
    ''' for example, DatabaseName "Main" with index 2 gives a "Main_2" folder.
    ''' </summary>
    Private Shared Function FilePath(ByVal fileName As String) As String
        Return Path.Combine(Path.Combine(Path.Combine(SerializationFolder, "Serialization"), _
                            DatabaseName & "_" & SerializationIndex), fileName)
    End Function

    ''' <summary>
    ''' Flattens one level only. Arrays of any reference type, such as Control(), pass the Object()
    ''' test by array covariance.
    ''' </summary>
    Private Shared Function Flatten(ByVal objects() As Object) As List(Of Object)
        Dim list As New List(Of Object)
        For Each obj As Object In objects
            If TypeOf obj Is Object() Then list.AddRange(CType(obj, Object())) Else list.Add(obj)
        Next
        Return list
    End Function

    ''' <summary>
    ''' Values become strings by implicit conversion. Specific control types are checked before the
    ''' general Tag cases, so a TextBox's Tag is never saved.
    ''' </summary>
    Private Shared Function ReadState(ByVal obj As Object) As String()
        If TypeOf obj Is Form Then
            Dim frm As Form = CType(obj, Form)
            ' Maximized or minimized forms save RestoreBounds, so the normal-size rectangle is
            ' kept. The window state follows as a fifth integer.
            Dim bounds As Rectangle = If(frm.WindowState = FormWindowState.Normal, frm.Bounds, frm.RestoreBounds)
            Return New String() {bounds.X, bounds.Y, bounds.Width, bounds.Height, CInt(frm.WindowState)}
        ElseIf TypeOf obj Is CheckBox Then
            Return New String() {CType(obj, CheckBox).Checked}
        ElseIf TypeOf obj Is RadioButton Then
            Return New String() {CType(obj, RadioButton).Checked}
        ElseIf TypeOf obj Is ComboBox Then
            Return New String() {CType(obj, ComboBox).SelectedIndex}
        ElseIf TypeOf obj Is TextBox Then
            Return New String() {CType(obj, TextBox).Text}
        ElseIf TypeOf obj Is Splitter Then
            Return New String() {CType(obj, Splitter).SplitPosition}
        ElseIf TypeOf obj Is Control AndAlso TypeOf CType(obj, Control).Tag Is IEnumerable AndAlso Not TypeOf CType(obj, Control).Tag Is String Then
            Return (From item As Object In CType(CType(obj, Control).Tag, IEnumerable) Select CStr(item)).ToArray()
        ElseIf TypeOf obj Is Control AndAlso CType(obj, Control).Tag IsNot Nothing Then
            Return New String() {CStr(CType(obj, Control).Tag)}
        End If
        ' Unhandled objects, or a control with no Tag, still take an empty entry, which keeps
        ' later positions aligned.
        Return New String() {}
    End Function

    Private Shared Sub WriteState(ByVal obj As Object, ByVal state() As String)
        If TypeOf obj Is Form Then
            Dim frm As Form = CType(obj, Form)
            ' Manual start position makes a form not yet shown use the bounds set here.
            frm.StartPosition = FormStartPosition.Manual
            frm.Bounds = New Rectangle(CInt(state(0)), CInt(state(1)), CInt(state(2)), CInt(state(3)))
            ' A saved Minimized state is skipped. A maximized state is set after the bounds, so
            ' un-maximizing returns to the saved rectangle.
            If CType(state(4), FormWindowState) <> FormWindowState.Minimized Then frm.WindowState = CType(state(4), FormWindowState)
        ElseIf TypeOf obj Is CheckBox Then
            CType(obj, CheckBox).Checked = CBool(state(0))
        ElseIf TypeOf obj Is RadioButton Then
            CType(obj, RadioButton).Checked = CBool(state(0))
        ElseIf TypeOf obj Is ComboBox Then
            ' A saved index at or beyond the current item count is ignored. A saved -1 clears the
            ' selection.
            If CInt(state(0)) < CType(obj, ComboBox).Items.Count Then CType(obj, ComboBox).SelectedIndex = CInt(state(0))
        ElseIf TypeOf obj Is TextBox Then
            CType(obj, TextBox).Text = state(0)
        ElseIf TypeOf obj Is Splitter Then
            CType(obj, Splitter).SplitPosition = CInt(state(0))
        ElseIf TypeOf obj Is TreeView Then
            CType(obj, Control).Tag = New ArrayList(state)
        ElseIf TypeOf obj Is Control AndAlso state.Length > 0 Then
            CType(obj, Control).Tag = state(0)
        End If
    End Sub

End Class
