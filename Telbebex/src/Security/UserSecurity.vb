Imports Telbebex.Common
Imports Telbebex.Data

Namespace Security

    ''' <summary>
    ''' The permissions of the program's users on screens and their controls. A permission is kept in
    ''' the configuration table under the user's ID, its key the menu item's name followed by the
    ''' control's name ("mnuEditGoodsbtnEdit") and its value a PermisionType number; without a stored
    ''' value the user has access.
    ''' </summary>
    Public Class UserSecurity

        Private Shared ReadOnly m_Security As New UserSecurity()

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Security() As UserSecurity
            Get
                Return m_Security
            End Get
        End Property

        Public ReadOnly Property ActiveUserID() As Integer
            Get
                Return If(Program.Config Is Nothing, 1, Program.Config.ActiveUserID)
            End Get
        End Property

        Public Function GetControlSetting(ByVal controlKey As String) As PermisionType
            Return GetControlSetting(ActiveUserID, controlKey)
        End Function

        Public Function GetControlSetting(ByVal userID As Integer, ByVal controlKey As String) As PermisionType
            Dim db As Database = Program.DbApplication
            If db Is Nothing Then Return PermisionType.Access
            Try
                Dim value As Object = db.ExecuteScalar("SELECT Value FROM configuration WHERE UserID = ? AND [Key] = ?", userID, controlKey)
                Dim permission As Integer
                If value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso Integer.TryParse(CStr(value), permission) Then
                    Return CType(permission, PermisionType)
                End If
            Catch ex As Exception
                WriteError(ex, "UserSecurity.GetControlSetting")
            End Try
            Return PermisionType.Access
        End Function

    End Class

End Namespace
