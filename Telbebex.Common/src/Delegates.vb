''' <summary>
''' The making of a packing recipe from a good and its linked good, which the screen that owns
''' the recipes assigns.
''' </summary>
Public NotInheritable Class Delegates

    Public Delegate Sub DelegateCreatePackingRecipe(ByVal goodID As Integer, ByVal linkedGoodID As Integer)

    Public Shared CreatePackingRecipe As DelegateCreatePackingRecipe

    Private Sub New()
    End Sub

End Class
