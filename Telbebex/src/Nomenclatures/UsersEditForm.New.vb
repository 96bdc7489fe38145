Namespace Nomenclatures
Partial Public Class UsersEditForm
    Inherits NomenclaturesEditForm

    ''' <summary>
    ''' The edit form of usersClass's current user (edit) or of a new user in its group; the level
    ''' and state combos are filled before FillEditFields selects in them.
    ''' </summary>
    Public Sub New(ByVal usersClass As Users, ByVal groupsClass As Groups, ByVal edit As Boolean)
        MyBase.New(usersClass, groupsClass, edit)
        InitializeComponent()
        m_User = usersClass
        m_Groups = groupsClass
        FillUserLevelCombo(0)
        FillStateCombo()
    End Sub

End Class
End Namespace
