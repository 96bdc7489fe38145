Imports Telbebex.Common.CommonModule
Imports Telbebex.Resources.Dictionary

Namespace Nomenclatures
Public Class DatamatrixForm
    ''' <summary>
    ''' Constructor of the form to be used for how badge
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ApplyResources(Me)
    End Sub

    ''' <summary>
    ''' Form constructor
    ''' </summary>
    ''' <param name="meantForLotLocation">True if the form will be used to enter lot number. False if it will be used for product datamatrix.</param>
    ''' <param name="good">Should contain the Good in the case <paramref name="meantForLotLocation" /> is False</param>
    Public Sub New(meantForLotLocation As Boolean, Optional good As Goods = Nothing)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ApplyResources(Me)
    End Sub

    ''' <summary>
    ''' Gets the output value of the form: A string containing the datamatrix entered by the user
    ''' </summary>
    Public ReadOnly Property Datamatrix As String
        Get
            ' The raw text is returned untrimmed. The box is multiline with MaxLength 255, so the
            ' value may contain line breaks, and it is empty when nothing was entered.
            Return tbDataMatrix.Text
        End Get
    End Property

    Private Sub DatamatrixForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub DatamatrixForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

    End Sub
    Private Sub tbDataMatrix_Enter(sender As Object, e As EventArgs) Handles tbDataMatrix.Enter
        If ControlOnFocus.Count > 0 Then
            ' Hash codes are compared, not references. A push happens only when the top entry
            ' differs, so entering the same box again adds no second entry.
            If ControlOnFocus.Peek.GetHashCode() <> sender.GetHashCode Then
                ControlOnFocus.Push(sender)
            End If
        Else
            ControlOnFocus.Push(sender)
        End If
    End Sub

    Private Sub tbDataMatrix_Leave(sender As Object, e As EventArgs) Handles tbDataMatrix.Leave
        If ControlOnFocus.Count > 0 Then
            ' The count check skips Pop when nothing is stored.
            ControlOnFocus.Pop()
        End If
    End Sub

End Class
End Namespace
