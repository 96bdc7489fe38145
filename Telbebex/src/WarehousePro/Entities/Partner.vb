Imports Telbebex.Common.CommonModule

Namespace WarehousePro.Entities
    ''' <summary>
    ''' Data holder for one partner as written by PartnersDBL.AddPartner. Every string except
    ''' CompanyName starts empty, so unset fields are stored as empty text. CompanyName stays
    ''' Nothing until set.
    ''' </summary>
    Public Class Partner

        ''' <summary>
        ''' Every string property here sits on a plain field whose setter does no check. The
        ''' empty-string start value therefore lasts only until a caller assigns Nothing, which is
        ''' then returned as given.
        ''' </summary>
        Private _code As String = String.Empty
        Public Property Code() As String
            Get
                Return _code
            End Get
            Set(value As String)
                _code = value
            End Set
        End Property

        ''' <summary>
        ''' This field has no initializer, so CompanyName reads as Nothing until it is first set.
        ''' Code that calls string methods on it has to allow for that.
        ''' </summary>
        Private _companyName As String
        Public Property CompanyName() As String
            Get
                Return _companyName
            End Get
            Set(value As String)
                ' The print name follows the first company name only: setting "A" then "B" leaves
                ' PrintCompanyName at "A". Setting PrintCompanyName first stops the copy. VB
                ' compares Nothing equal to an empty string, so a print name of Nothing is also
                ' overwritten.
                _companyName = value

                ' The test reads through the PrintCompanyName property, and the copy writes
                ' through its setter, so any logic added to that property runs here too. Trace:
                ' setting CompanyName to Nothing first copies Nothing. A later CompanyName of "A"
                ' still passes the test and copies "A". Clearing PrintCompanyName back to "" makes
                ' the next CompanyName copy again.
                If (PrintCompanyName = String.Empty) Then
                    PrintCompanyName = value
                End If
            End Set
        End Property

        Private _bulstat As String = String.Empty
        Public Property Bulstat() As String
            Get
                Return _bulstat
            End Get
            Set(value As String)
                _bulstat = value
            End Set
        End Property

        Private _taxNo As String = String.Empty
        Public Property TaxNo() As String
            Get
                Return _taxNo
            End Get
            Set(value As String)
                _taxNo = value
            End Set
        End Property

        Private _contactName As String = String.Empty
        Public Property ContactName() As String
            Get
                Return _contactName
            End Get
            Set(value As String)
                _contactName = value
            End Set
        End Property

        Private _city As String = String.Empty
        Public Property City() As String
            Get
                Return _city
            End Get
            Set(value As String)
                _city = value
            End Set
        End Property

        Private _address As String = String.Empty
        Public Property Address() As String
            Get
                Return _address
            End Get
            Set(value As String)
                _address = value
            End Set
        End Property

        Private _phoneNo As String = String.Empty
        Public Property PhoneNo() As String
            Get
                Return _phoneNo
            End Get
            Set(value As String)
                _phoneNo = value
            End Set
        End Property

        Private _faxNo As String = String.Empty
        Public Property FaxNo() As String
            Get
                Return _faxNo
            End Get
            Set(value As String)
                _faxNo = value
            End Set
        End Property

        Private _eMail As String = String.Empty
        Public Property eMail() As String
            Get
                Return _eMail
            End Get
            Set(value As String)
                _eMail = value
            End Set
        End Property

        Private _bankName As String = String.Empty
        Public Property BankName() As String
            Get
                Return _bankName
            End Get
            Set(value As String)
                _bankName = value
            End Set
        End Property

        Private _bankCode As String = String.Empty
        Public Property BankCode() As String
            Get
                Return _bankCode
            End Get
            Set(value As String)
                _bankCode = value
            End Set
        End Property

        Private _bankAccountNo As String = String.Empty
        Public Property BankAccountNo() As String
            Get
                Return _bankAccountNo
            End Get
            Set(value As String)
                _bankAccountNo = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as the enum's integer value in the PriceGroup column.
        ''' </summary>
        Private _priceGroup As GoodPriceGroup = GoodPriceGroup.First
        ''' <summary>
        ''' First is only the start value. The setter keeps any GoodPriceGroup value, including an
        ''' integer cast to the enum that names no member.
        ''' </summary>
        Public Property PriceGroup() As GoodPriceGroup
            Get
                Return _priceGroup
            End Get
            Set(value As GoodPriceGroup)
                _priceGroup = value
            End Set
        End Property

        Private _discount As Double
        ''' <summary>
        ''' Starts at 0. The setter takes any Double, whether negative, zero or NaN, with no range
        ''' check.
        ''' </summary>
        Public Property Discount() As Double
            Get
                Return _discount
            End Get
            Set(value As Double)
                _discount = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as the enum's integer value in the Type column.
        ''' </summary>
        Private _type As PartnerType
        ''' <summary>
        ''' There is no initializer, so Type holds the PartnerType value 0 until set, whether or not
        ''' 0 is a named member. As with PriceGroup, the setter keeps undefined values.
        ''' </summary>
        Public Property Type() As PartnerType
            Get
                Return _type
            End Get
            Set(value As PartnerType)
                _type = value
            End Set
        End Property

        ''' <summary>
        ''' Written to the IsVeryUsed column.
        ''' </summary>
        Private _priority As Integer = 0
        Public Property Priority() As Integer
            Get
                Return _priority
            End Get
            Set(value As Integer)
                _priority = value
            End Set
        End Property

        ''' <summary>
        ''' Starts at -1 and is written unchanged to GroupID when not set.
        ''' </summary>
        Private _groupID As Integer = -1
        ''' <summary>
        ''' The setter keeps any Integer, including other negative numbers, so -1 is not reserved by
        ''' this class.
        ''' </summary>
        Public Property GroupID() As Integer
            Get
                Return _groupID
            End Get
            Set(value As Integer)
                _groupID = value
            End Set
        End Property

        ''' <summary>
        ''' Written to Deleted through CInt, so True becomes -1 and False becomes 0.
        ''' </summary>
        Private _disabled As Boolean
        ''' <summary>
        ''' Starts False until set.
        ''' </summary>
        Public Property Disabled() As Boolean
            Get
                Return _disabled
            End Get
            Set(value As Boolean)
                _disabled = value
            End Set
        End Property

        Private _cardNo As String = String.Empty
        Public Property CardNo() As String
            Get
                Return _cardNo
            End Get
            Set(value As String)
                _cardNo = value
            End Set
        End Property

        Private _paymentDays As Integer
        ''' <summary>
        ''' PaymentDays starts at 0, and the setter keeps negative numbers as given.
        ''' </summary>
        Public Property PaymentDays() As Integer
            Get
                Return _paymentDays
            End Get
            Set(value As Integer)
                _paymentDays = value
            End Set
        End Property

        ''' <summary>
        ''' The Print properties fill the Company2, MOL2, City2, Address2 and Phone2 columns.
        ''' </summary>
        Private _printCompanyName As String = String.Empty
        ''' <summary>
        ''' This setter writes only its own field and never touches CompanyName, so the copy between
        ''' the two runs one way, from CompanyName into this property.
        ''' </summary>
        Public Property PrintCompanyName() As String
            Get
                Return _printCompanyName
            End Get
            Set(value As String)
                _printCompanyName = value
            End Set
        End Property

        Private _printContactName As String = String.Empty
        ''' <summary>
        ''' Unlike PrintCompanyName, this and the remaining Print properties are never filled from
        ''' ContactName, City, Address or PhoneNo. They stay empty unless set directly.
        ''' </summary>
        Public Property PrintContactName() As String
            Get
                Return _printContactName
            End Get
            Set(value As String)
                _printContactName = value
            End Set
        End Property

        Private _printCity As String = String.Empty
        Public Property PrintCity() As String
            Get
                Return _printCity
            End Get
            Set(value As String)
                _printCity = value
            End Set
        End Property

        Private _printAddress As String = String.Empty
        Public Property PrintAddress() As String
            Get
                Return _printAddress
            End Get
            Set(value As String)
                _printAddress = value
            End Set
        End Property

        Private _printPhoneNo As String = String.Empty
        Public Property PrintPhoneNo() As String
            Get
                Return _printPhoneNo
            End Get
            Set(value As String)
                _printPhoneNo = value
            End Set
        End Property

        ''' <summary>
        ''' UserField1 to UserField3 fill BankVATName, BankVATCode and BankVATAcct; UserField4 and
        ''' UserField5 fill Note1 and Note2.
        ''' </summary>
        Private _userField1 As String = String.Empty
        Public Property UserField1() As String
            Get
                Return _userField1
            End Get
            Set(value As String)
                _userField1 = value
            End Set
        End Property

        Private _userField2 As String = String.Empty
        Public Property UserField2() As String
            Get
                Return _userField2
            End Get
            Set(value As String)
                _userField2 = value
            End Set
        End Property

        Private _userField3 As String = String.Empty
        Public Property UserField3() As String
            Get
                Return _userField3
            End Get
            Set(value As String)
                _userField3 = value
            End Set
        End Property

        Private _useField4 As String = String.Empty
        ''' <summary>
        ''' This backing field is spelled _useField4, unlike its neighbours, so a search for
        ''' _userField4 finds nothing. The property keeps the UserField4 name.
        ''' </summary>
        Public Property UserField4() As String
            Get
                Return _useField4
            End Get
            Set(value As String)
                _useField4 = value
            End Set
        End Property

        Private _userField5 As String = String.Empty
        Public Property UserField5() As String
            Get
                Return _userField5
            End Get
            Set(value As String)
                _userField5 = value
            End Set
        End Property

    End Class

End Namespace
