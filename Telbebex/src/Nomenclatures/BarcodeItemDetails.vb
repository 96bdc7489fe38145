Imports Telbebex.Common

Namespace Nomenclatures

    ''' <summary>
    ''' What ValidateTemplate finds wrong in a barcode template.
    ''' </summary>
    Public Enum TemplateValidationError
        None
        InvalidCharsFound
        ItemCodeNotSpecified
        MultipleQuantities
        MultiplePrices
        MultipleLots
        MultipleSerialNumbers
        MultipleLocations
        MultipleProductionDates
        MultipleExpiryDates
        InvalidFormat
        ProductionDateIncomplete
        ExpiryDateIncomplete
    End Enum

    ''' <summary>
    ''' The kinds of marking code CheckGS1Datamatrix tells apart; notExists for any other text. The
    ''' vr names are the ones FindByDataMatrix reads them by: each stands for the kind whose serial
    ''' it takes (the same length and place ShowDatamatrixForm takes for that kind).
    ''' </summary>
    Public Enum eGS1ValidationResult
        notExists
        TabacoPattern
        CertificatePatern
        FootWeareCodeProduct
        FootWearQR_Code
        FootWear_21_91_92_88
        FootWear_21_91_92_44
        FootWear_21_20_91_92_44
        FootWear_21_6_93
        FootWearWeight
        FootWear_13char
        TabacoBy_7Char
        TabacoByWithWeight
        FootWearSerial
        MilkPattern
        FootWear_4char
        FootWear_5char
        FootWear_6char
        FootWear_7char
        FootWear_8char
        FootWear_9char
        PostOffice_Patern
        AlcoExcisePattern
        vrUnknownBarcode = notExists
        vrTobacoMark = TabacoPattern
        vrShoesOld = FootWearQR_Code
        vrPharmaGS1 = FootWear_21_91_92_88
        vrPharmaGS1Err = FootWear_21_91_92_44
        vrPharmaGS1Err2 = FootWear_21_20_91_92_44
        vrTabaco10 = FootWear_21_6_93
        vrTabaco11 = FootWearWeight
        vrTabaco12 = FootWear_13char
        vrTabaco21 = TabacoBy_7Char
        vrTabaco22 = TabacoByWithWeight
        vrTabaco23 = FootWearSerial
        vrTabaco400 = MilkPattern
        vrTabaco40 = FootWear_4char
        vrTabaco16 = FootWear_5char
        vrTabaco17 = FootWear_6char
        vrTabaco18 = FootWear_7char
        vrTabaco19 = FootWear_8char
        vrTabaco20 = FootWear_9char
        vrInvalidFormat = CertificatePatern
        vrShoes = PostOffice_Patern
        vrLicenceType = AlcoExcisePattern
    End Enum

    ''' <summary>
    ''' The kind of marked goods a code belongs to.
    ''' </summary>
    Public Enum eLabeledItemsType
        unknownType
        Tobacco
        Perfumes
        TobaccoOther
        AlcoholOrOther
        Shoes
        BY_Tobacco
        FootWear
        Certification
        PostOffice_Ukraine
        Medicine
    End Enum

    ''' <summary>
    ''' The marking data read from a scanned code.
    ''' </summary>
    Public Structure TLabeledItemType
        Public LabelType As eLabeledItemsType
        Public BarcodeType As eGS1ValidationResult
        Public Excise As String
        Public GTIN As String
        Public Serial As String
        Public Prefix As String
        Public MRP As Double
        Public Quantity As Double
    End Structure

    ''' <summary>
    ''' The good a scanned code names, with what the code itself carries (quantity, price, lot,
    ''' dates, marking data).
    ''' </summary>
    Public Class BarcodeItemDetails
        Public goodID As Integer
        Public goodType As Integer
        Public code As String = String.Empty
        Public goodName As String = String.Empty
        Public goodPrintName As String = String.Empty
        Public primaryBarcode As String = String.Empty
        Public primaryCatalog As String = String.Empty
        Public measure As String = String.Empty
        Public ratio As Double = 1
        Public qtty As Double
        Public priceIn As Double
        Public priceOut1 As Double
        Public priceOut2 As Double
        Public priceOut3 As Double
        Public priceOut4 As Double
        Public priceOut5 As Double
        Public priceOut6 As Double
        Public priceOut7 As Double
        Public priceOut8 As Double
        Public priceOut9 As Double
        Public priceOut10 As Double
        Public vatValue As Double
        Public lot As String
        Public serialNumber As String
        Public storageLocation As String
        Public productionDate As DateTime?
        Public expiryDate As DateTime?
        Public IsFoundByBarcode2 As Boolean
        Public IsWeightBarcode As Boolean
        Public IsPriceBarcode As Boolean
        Public LabeledItemData As TLabeledItemType
    End Class

End Namespace
