''' <summary>
''' What a user may do with a screen or one of its controls; the key of the setting is the menu
''' item's name followed by the control's name ("mnuEditGoodsbtnEdit").
''' </summary>
Public Enum PermisionType
    Access
    FullAccess = Access
    [ReadOnly]
    Hide
End Enum

''' <summary>
''' Where a change of a nomenclature was made; written, as a number, into the application log.
''' </summary>
Public Enum TNomenclatureActionSource
    nasEdit
    nasChangeGroup
    nasDeleteNomenclature
    nasDeleteNomenclatureFromMainForm
    Goods
End Enum

''' <summary>
''' The fast actions of the lists' context menu.
''' </summary>
Public Enum TNomenclatureContextMenu
    EditRecipe
    PrintBarcodes
    NutritionCalculator
    ChangeVATGroup
    ChangeUnitOfSale1
    MarkAsLabeled
    ChangeState
    ChangeType
    GroupDeleteItems
    ChangePriceGroup
    ChangePartnerState
    ChangePartnerType
    ChangeDiscountPartner
    ChangePartnerPaymentDays
    DeletePartner
    BindToObject
    ChangeObjectFeature
    ChangeObjectState
    BindUserToObjects
    BindUserToRegistationObject
    ChangeUserStatus
End Enum

''' <summary>
''' The user levels that unlock the edit fields, in the order of UserLevel.
''' </summary>
Public Enum TAccessLevel
    alLowLevel = UserLevel.User
    alNormalLevel = UserLevel.Chief
    alHighLevel = UserLevel.Admin
End Enum
