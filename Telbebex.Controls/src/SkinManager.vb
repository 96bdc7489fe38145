''' <summary>
''' The skins are colour schemes for the forms' background. "Standard" is the system's own colours;
''' the configuration keeps a skin's config name, the lists show its display name.
''' </summary>
Public Class SkinManager

    Private Const StandardSkin As String = "Standard"

    Private Shared ReadOnly m_ConfigNames() As String = {"Blue", "Silver", "Green"}
    Private Shared ReadOnly m_DisplayNames() As String = {"Blue", "Silver", "Green"}
    Private Shared ReadOnly m_Colors() As Color = {Color.FromArgb(214, 227, 242), Color.FromArgb(226, 228, 232), Color.FromArgb(221, 235, 214)}

    Private Shared m_Current As Integer = -1

    ''' <summary>
    ''' When False, skins are no longer applied to the forms.
    ''' </summary>
    Public Shared ApplySkin As Boolean = True

    Public Shared Function SkinNames() As String()
        Return CType(m_DisplayNames.Clone(), String())
    End Function

    ''' <summary>
    ''' Gives String.Empty for an unknown config name, the standard skin's included.
    ''' </summary>
    Public Shared Function GetSkinDisplayName(ByVal configName As String) As String
        Dim index As Integer = Array.IndexOf(m_ConfigNames, configName)
        Return If(index < 0, String.Empty, m_DisplayNames(index))
    End Function

    ''' <summary>
    ''' Gives the standard skin's config name for a display name that is not a skin's.
    ''' </summary>
    Public Shared Function GetSkinConfigName(ByVal displayName As String) As String
        Dim index As Integer = Array.IndexOf(m_DisplayNames, If(displayName, String.Empty).Trim())
        Return If(index < 0, StandardSkin, m_ConfigNames(index))
    End Function

    ''' <summary>
    ''' Makes the skin current and applies it to the open forms.
    ''' </summary>
    Public Shared Sub LoadSkin(ByVal configName As String)
        m_Current = Array.IndexOf(m_ConfigNames, configName)
        For Each openForm As Form In Application.OpenForms
            SkinForm(openForm)
        Next
    End Sub

    Friend Shared Sub SkinForm(ByVal form As Form)
        If Not ApplySkin Then Exit Sub
        If m_Current < 0 Then
            form.BackColor = SystemColors.Control
        Else
            form.BackColor = m_Colors(m_Current)
        End If
    End Sub

End Class
