Namespace WarehousePro.Entities
    ''' <summary>
    ''' One of the user's own company records, written by MyCompanyDBL.AddMyCompany into the
    ''' registration table.
    ''' </summary>
    Public Class MyCompany
        ''' <summary>
        ''' The text fields are plain backing stores. No property here validates, trims or copies
        ''' its value, so each getter returns exactly what the last setter stored.
        ''' </summary>
        Dim _code As String
        Dim _companyName As String
        Dim _bulstat As String
        Dim _taxNo As String
        Dim _contactName As String
        Dim _city As String
        Dim _address As String
        Dim _phoneNo As String
        Dim _faxNo As String
        Dim _eMail As String
        Dim _bankName As String
        Dim _bankCode As String
        Dim _bankAccountNo As String
        ''' <summary>
        ''' Left out of the constructor, so it starts at the Boolean default of False until
        ''' IsDefault is assigned.
        ''' </summary>
        Dim _isDefault As Boolean
        ''' <summary>
        ''' Left out of the constructor, so it starts at 0. The setter takes any Integer, negative
        ''' values included, with no range check.
        ''' </summary>
        Dim _disabled As Integer
        Dim _userField1 As String
        Dim _userField2 As String
        Dim _userField3 As String

        ''' <summary>
        ''' Every text field except CompanyName starts as an empty string, so unset fields reach the
        ''' insert as empty strings. CompanyName stays Nothing until it is set.
        ''' </summary>
        Public Sub New()
            ' Each assignment touches a separate field, so their order has no effect. Removing one
            ' would leave that property reading Nothing on a new record.
            _code = String.Empty
            _bulstat = String.Empty
            _taxNo = String.Empty
            _contactName = String.Empty
            _city = String.Empty
            _address = String.Empty
            _phoneNo = String.Empty
            _faxNo = String.Empty
            _eMail = String.Empty
            _bankName = String.Empty
            _bankCode = String.Empty
            _bankAccountNo = String.Empty
            _userField1 = String.Empty
            _userField2 = String.Empty
            _userField3 = String.Empty
        End Sub

        Public Property Code() As String
            Get
                Return _code
            End Get
            Set(value As String)
                ' The setter accepts Nothing, which replaces the empty-string default the
                ' constructor gave. The same holds for every other string setter in this class.
                _code = value
            End Set
        End Property

        ''' <summary>
        ''' Must hold non-blank text for SaveDefaultCompany to store the record.
        ''' </summary>
        Public Property CompanyName() As String
            Get
                Return _companyName
            End Get
            Set(value As String)
                ' Blank or Nothing values are stored here without complaint. The non-blank rule is
                ' checked elsewhere, not in this setter.
                _companyName = value
            End Set
        End Property

        Public Property Bulstat() As String
            Get
                Return _bulstat
            End Get
            Set(value As String)
                _bulstat = value
            End Set
        End Property

        Public Property TaxNo() As String
            Get
                Return _taxNo
            End Get
            Set(value As String)
                _taxNo = value
            End Set
        End Property

        ''' <summary>
        ''' Written to the MOL column.
        ''' </summary>
        Public Property ContactName() As String
            Get
                Return _contactName
            End Get
            Set(value As String)
                _contactName = value
            End Set
        End Property

        Public Property City() As String
            Get
                Return _city
            End Get
            Set(value As String)
                _city = value
            End Set
        End Property

        Public Property Address() As String
            Get
                Return _address
            End Get
            Set(value As String)
                _address = value
            End Set
        End Property

        Public Property PhoneNo() As String
            Get
                Return _phoneNo
            End Get
            Set(value As String)
                _phoneNo = value
            End Set
        End Property

        Public Property FaxNo() As String
            Get
                Return _faxNo
            End Get
            Set(value As String)
                _faxNo = value
            End Set
        End Property

        Public Property eMail() As String
            Get
                Return _eMail
            End Get
            Set(value As String)
                _eMail = value
            End Set
        End Property

        Public Property BankName() As String
            Get
                Return _bankName
            End Get
            Set(value As String)
                _bankName = value
            End Set
        End Property

        Public Property BankCode() As String
            Get
                Return _bankCode
            End Get
            Set(value As String)
                _bankCode = value
            End Set
        End Property

        ''' <summary>
        ''' Written to the BankAcct column.
        ''' </summary>
        Public Property BankAccountNo() As String
            Get
                Return _bankAccountNo
            End Get
            Set(value As String)
                _bankAccountNo = value
            End Set
        End Property

        ''' <summary>
        ''' MyCompanyService overwrites this value: True through SaveDefaultCompany, False through
        ''' SaveMyCompany.
        ''' </summary>
        Public Property IsDefault() As Boolean
            Get
                Return _isDefault
            End Get
            Set(value As Boolean)
                _isDefault = value
            End Set
        End Property

        ''' <summary>
        ''' An Integer, passed unchanged into the Deleted column.
        ''' </summary>
        Public Property Disabled() As Integer
            Get
                Return _disabled
            End Get
            Set(value As Integer)
                ' The value is stored as given. A record built without setting this property
                ' carries 0.
                _disabled = value
            End Set
        End Property

        ''' <summary>
        ''' Written to the BankVATAcct column.
        ''' </summary>
        Public Property UserField1() As String
            Get
                Return _userField1
            End Get
            Set(value As String)
                _userField1 = value
            End Set
        End Property

        ''' <summary>
        ''' Written to the Note1 column.
        ''' </summary>
        Public Property UserField2() As String
            Get
                Return _userField2
            End Get
            Set(value As String)
                _userField2 = value
            End Set
        End Property

        ''' <summary>
        ''' Written to the Note2 column.
        ''' </summary>
        Public Property UserField3() As String
            Get
                Return _userField3
            End Get
            Set(value As String)
                _userField3 = value
            End Set
        End Property

    End Class
End Namespace
