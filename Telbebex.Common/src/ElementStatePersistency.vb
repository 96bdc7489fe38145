Imports System.IO

''' <summary>
''' Named values of a screen kept in a file of the active user's folder: Load the file, read or
''' write values by section and key, Save it back.
''' </summary>
Public Class ElementStatePersistency

    ''' <summary>
    ''' Shared, and part of every file path, so changing it moves every instance to another
    ''' subfolder.
    ''' </summary>
    Public Shared FolderIndex As String = "1"

    ''' <summary>
    ''' Keys are the section and key joined by a dot, as "Form.Size".
    ''' </summary>
    Private m_values As New Dictionary(Of String, String)

    Private Shared Function FilePath(ByVal fileName As String) As String
        ' Builds GetApplicationDataPath()\State\FolderIndex\fileName.
        Return Path.Combine(Path.Combine(Path.Combine(GetApplicationDataPath(), "State"), FolderIndex), fileName)
    End Function

    Public Sub Load(ByVal fileName As String)
        ' Cleared first, so a missing file leaves no values from an earlier Load.
        m_values.Clear()
        If Not File.Exists(FilePath(fileName)) Then Exit Sub
        For Each item As XElement In XDocument.Load(FilePath(fileName)).Root.Elements("Item")
            ' If an Item key appears twice, the later one wins.
            m_values(item.@Key) = item.@Value
        Next
    End Sub

    Public Sub Save(ByVal fileName As String)
        ' Creates the whole folder chain first, because saving into a missing folder fails.
        Directory.CreateDirectory(Path.GetDirectoryName(FilePath(fileName)))
        Dim root As New XElement("State")
        For Each pair As KeyValuePair(Of String, String) In m_values
            root.Add(New XElement("Item", New XAttribute("Key", pair.Key), New XAttribute("Value", pair.Value)))
        Next
        root.Save(FilePath(fileName))
    End Sub

    Public Function ReadState(ByVal section As String, ByVal key As String, ByVal defaultValue As Object) As Object
        Dim value As String = Nothing
        ' A stored value comes back as a String whatever type the default has.
        If m_values.TryGetValue(section & "." & key, value) Then Return value
        Return defaultValue
    End Function

    Public Sub WriteState(ByVal section As String, ByVal key As String, ByVal value As Object)
        m_values(section & "." & key) = CStr(value)
    End Sub

    ''' <summary>
    ''' The control's place and size.
    ''' </summary>
    Public Sub WriteTypeProperties(ByVal section As String, ByVal ctrl As Control)
        ' Saved as "left;top", for example "10;20".
        WriteState(section, "Location", String.Format("{0};{1}", ctrl.Left, ctrl.Top))
        WriteState(section, "Size", String.Format("{0};{1}", ctrl.Width, ctrl.Height))
    End Sub

    Public Sub ReadTypeProperties(ByVal section As String, ByVal ctrl As Control)
        ' The control's current values serve as defaults, so a missing entry leaves it unchanged.
        Dim location() As String = CStr(ReadState(section, "Location", ctrl.Left & ";" & ctrl.Top)).Split(";"c)
        Dim size() As String = CStr(ReadState(section, "Size", ctrl.Width & ";" & ctrl.Height)).Split(";"c)
        ' A part that is not a number makes CInt throw.
        ctrl.Location = New Point(CInt(location(0)), CInt(location(1)))
        ctrl.Size = New Size(CInt(size(0)), CInt(size(1)))
    End Sub

End Class
