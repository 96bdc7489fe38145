' Acts as a SOAP client for a product metadata service: ProductMetadataSharingService sends six
' operations (one add, one update and four lookups) over HTTP. Each operation can run blocking
' through Invoke or in the background through InvokeAsync. Items travel both ways as ItemMetaData
' objects, which the XML serializer maps to and from the service's data contract namespace. Each
' background call finishes through a lazily created callback that raises the matching Completed
' event, and the four lookups wrap their raw results in their own event-args type. The endpoint
' comes from application settings, and two shadowed properties tie default-credential use to
' whether that endpoint is a localhost URL on port 1024 or above.
Imports Telbebex
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.PMSService
''' <summary>
''' The URL and credential properties shadow the base ones, so code that holds this object through a
''' SoapHttpClientProtocol reference reaches the base members directly and skips the credential
''' bookkeeping below.
''' </summary>
<System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpBinding_IProductMetadataSharingService", [Namespace]:="http://tempuri.org/"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.7905")>  _
Public Class ProductMetadataSharingService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' These are the callbacks handed to InvokeAsync, one per operation. Each starts as Nothing and
    ''' is set on the first asynchronous call, so later calls reuse the same delegate.
    ''' </summary>
    Private AddItemOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UpdateItemOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetItemsOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetAllItemsOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetItemBarcodesOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetSingleItemOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' This is True once the caller has set UseDefaultCredentials, or when the starting URL is not
    ''' local. While it stays False, moving Url from a local endpoint to a remote one switches
    ''' default credentials back off.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    ''' <summary>
    ''' A localhost URL on port 1024 or above turns default credentials on without marking them as
    ''' the caller's choice. Any other URL marks the choice as already made, so a later Url change
    ''' leaves credentials alone.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.Url = Global.Telbebex.My.MySettings.Default.Nomenclatures_PMSService_ProductMetadataSharingService
        ' The check parses the setting with New Uri, so a non-empty setting that is not an
        ' absolute URL makes construction throw.
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            Me.UseDefaultCredentials = true
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    ''' <summary>
    ''' Shadowed so that changing the endpoint can undo automatic credentials. Example: built with
    ''' host localhost on port 8080, UseDefaultCredentials is True and the flag is False; setting
    ''' Url to another host then sets UseDefaultCredentials to False before storing the new URL. If
    ''' the caller had assigned UseDefaultCredentials, or the old URL was not local, the setter only
    ''' stores the value.
    ''' </summary>
    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set
            ' The old URL must be tested before it is overwritten, which is why this check
            ' precedes the assignment. Because of AndAlso, the new value is parsed only when the
            ' first two tests pass, so an invalid new URL throws here only in that case.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                ' This writes the base property directly so that the flag stays False. Going
                ' through the shadowed setter would mark the choice as explicit.
                MyBase.UseDefaultCredentials = false
            End If
            MyBase.Url = value
        End Set
    End Property
    
    ''' <summary>
    ''' Any assignment through this property, True or False, counts as the caller's choice and stops
    ''' the Url setter from changing credentials afterwards.
    ''' </summary>
    Public Shadows Property UseDefaultCredentials() As Boolean
        Get
            Return MyBase.UseDefaultCredentials
        End Get
        Set
            MyBase.UseDefaultCredentials = value
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property
    
    ''' <summary>
    ''' Each event fires when the matching Async call finishes. AddItem and UpdateItem report only
    ''' the error, the cancellation and the user state, while the four lookups also carry results.
    ''' </summary>
    Public Event AddItemCompleted As AddItemCompletedEventHandler
    
    Public Event UpdateItemCompleted As UpdateItemCompletedEventHandler
    
    Public Event GetItemsCompleted As GetItemsCompletedEventHandler
    
    Public Event GetAllItemsCompleted As GetAllItemsCompletedEventHandler
    
    Public Event GetItemBarcodesCompleted As GetItemBarcodesCompletedEventHandler
    
    Public Event GetSingleItemCompleted As GetSingleItemCompletedEventHandler
    
    ''' <summary>
    ''' Sends AddItem and blocks until the reply comes. The ignored flag userNumberSpecified follows
    ''' the XML serializer's Specified convention: when it is False the userNumber element is left
    ''' out, so 0 with the flag False differs from 0 with it True. A server fault surfaces as a
    ''' SoapException from Invoke.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IProductMetadataSharingService/AddItem", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub AddItem(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal item As ItemMetaData, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal languageCode As String, ByVal userNumber As Integer, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal userNumberSpecified As Boolean, ByVal productID As String, ByVal dbGUID As String)
        ' The array order must match this method's parameter order, because Invoke serializes the
        ' values by position against the declared parameters. The Async overload builds the same
        ' array.
        Me.Invoke("AddItem", New Object() {item, languageCode, userNumber, userNumberSpecified, productID, dbGUID})
    End Sub
    
    Public Overloads Sub AddItemAsync(ByVal item As ItemMetaData, ByVal languageCode As String, ByVal userNumber As Integer, ByVal userNumberSpecified As Boolean, ByVal productID As String, ByVal dbGUID As String)
        Me.AddItemAsync(item, languageCode, userNumber, userNumberSpecified, productID, dbGUID, Nothing)
    End Sub
    
    ''' <summary>
    ''' Starts AddItem without blocking. userState comes back unchanged in the completed event args
    ''' and is the handle that CancelAsync uses.
    ''' </summary>
    Public Overloads Sub AddItemAsync(ByVal item As ItemMetaData, ByVal languageCode As String, ByVal userNumber As Integer, ByVal userNumberSpecified As Boolean, ByVal productID As String, ByVal dbGUID As String, ByVal userState As Object)
        If (Me.AddItemOperationCompleted Is Nothing) Then
            Me.AddItemOperationCompleted = AddressOf Me.OnAddItemOperationCompleted
        End If
        Me.InvokeAsync("AddItem", New Object() {item, languageCode, userNumber, userNumberSpecified, productID, dbGUID}, Me.AddItemOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' The base class passes InvokeCompletedEventArgs here. AddItem returns nothing, so only the
    ''' error, the cancellation and the state are copied into plain AsyncCompletedEventArgs.
    ''' </summary>
    Private Sub OnAddItemOperationCompleted(ByVal arg As Object)
        ' AddItemCompletedEvent is the hidden delegate field VB declares for the event. With no
        ' handler attached, the outcome, including any error, goes nowhere.
        If (Not (Me.AddItemCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent AddItemCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' idSpecified controls whether id is written at all. name and image may be Nothing and are
    ''' then sent as nil elements, and the image bytes travel as base64 text.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IProductMetadataSharingService/UpdateItem", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub UpdateItem(ByVal id As Integer, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal idSpecified As Boolean, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal name As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=true)> ByVal image() As Byte, ByVal dbGUID As String)
        Me.Invoke("UpdateItem", New Object() {id, idSpecified, name, image, dbGUID})
    End Sub
    
    Public Overloads Sub UpdateItemAsync(ByVal id As Integer, ByVal idSpecified As Boolean, ByVal name As String, ByVal image() As Byte, ByVal dbGUID As String)
        Me.UpdateItemAsync(id, idSpecified, name, image, dbGUID, Nothing)
    End Sub
    
    Public Overloads Sub UpdateItemAsync(ByVal id As Integer, ByVal idSpecified As Boolean, ByVal name As String, ByVal image() As Byte, ByVal dbGUID As String, ByVal userState As Object)
        If (Me.UpdateItemOperationCompleted Is Nothing) Then
            Me.UpdateItemOperationCompleted = AddressOf Me.OnUpdateItemOperationCompleted
        End If
        Me.InvokeAsync("UpdateItem", New Object() {id, idSpecified, name, image, dbGUID}, Me.UpdateItemOperationCompleted, userState)
    End Sub
    
    Private Sub OnUpdateItemOperationCompleted(ByVal arg As Object)
        If (Not (Me.UpdateItemCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UpdateItemCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Looks up items by barcode; bLoadImages is sent only when bLoadImagesSpecified is True. A nil
    ''' array in the reply comes back as Nothing rather than as an empty array, so callers should
    ''' test for both.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IProductMetadataSharingService/GetItems", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetItems(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal barcode As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal languageCode As String, ByVal bLoadImages As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal bLoadImagesSpecified As Boolean) As <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ProductMetadataSharingProject")> ItemMetaData()
        Dim results() As Object = Me.Invoke("GetItems", New Object() {barcode, languageCode, bLoadImages, bLoadImagesSpecified})
        ' Invoke returns one slot per return value, and slot 0 holds the deserialized return, here
        ' an ItemMetaData array.
        Return CType(results(0),ItemMetaData())
    End Function
    
    Public Overloads Sub GetItemsAsync(ByVal barcode As String, ByVal languageCode As String, ByVal bLoadImages As Boolean, ByVal bLoadImagesSpecified As Boolean)
        Me.GetItemsAsync(barcode, languageCode, bLoadImages, bLoadImagesSpecified, Nothing)
    End Sub
    
    Public Overloads Sub GetItemsAsync(ByVal barcode As String, ByVal languageCode As String, ByVal bLoadImages As Boolean, ByVal bLoadImagesSpecified As Boolean, ByVal userState As Object)
        If (Me.GetItemsOperationCompleted Is Nothing) Then
            Me.GetItemsOperationCompleted = AddressOf Me.OnGetItemsOperationCompleted
        End If
        Me.InvokeAsync("GetItems", New Object() {barcode, languageCode, bLoadImages, bLoadImagesSpecified}, Me.GetItemsOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' The raw Results array is passed on unopened, so the handler reads it through Result, which
    ''' throws first if the call failed or was cancelled.
    ''' </summary>
    Private Sub OnGetItemsOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetItemsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetItemsCompleted(Me, New GetItemsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' idCounter is sent only when idCounterSpecified is True. languageCode goes out as a nil
    ''' element when it is Nothing.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IProductMetadataSharingService/GetAllItems", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetAllItems(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal languageCode As String, ByVal idCounter As Integer, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal idCounterSpecified As Boolean) As <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ProductMetadataSharingProject")> ItemMetaData()
        Dim results() As Object = Me.Invoke("GetAllItems", New Object() {languageCode, idCounter, idCounterSpecified})
        Return CType(results(0),ItemMetaData())
    End Function
    
    Public Overloads Sub GetAllItemsAsync(ByVal languageCode As String, ByVal idCounter As Integer, ByVal idCounterSpecified As Boolean)
        Me.GetAllItemsAsync(languageCode, idCounter, idCounterSpecified, Nothing)
    End Sub
    
    Public Overloads Sub GetAllItemsAsync(ByVal languageCode As String, ByVal idCounter As Integer, ByVal idCounterSpecified As Boolean, ByVal userState As Object)
        If (Me.GetAllItemsOperationCompleted Is Nothing) Then
            Me.GetAllItemsOperationCompleted = AddressOf Me.OnGetAllItemsOperationCompleted
        End If
        Me.InvokeAsync("GetAllItems", New Object() {languageCode, idCounter, idCounterSpecified}, Me.GetAllItemsOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetAllItemsOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetAllItemsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetAllItemsCompleted(Me, New GetAllItemsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' There is no optional parameter here, so both strings are always sent, as nil elements when
    ''' they are Nothing.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IProductMetadataSharingService/GetItemBarcodes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetItemBarcodes(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal name As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal languageCode As String) As <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ProductMetadataSharingProject")> ItemMetaData()
        Dim results() As Object = Me.Invoke("GetItemBarcodes", New Object() {name, languageCode})
        Return CType(results(0),ItemMetaData())
    End Function
    
    Public Overloads Sub GetItemBarcodesAsync(ByVal name As String, ByVal languageCode As String)
        Me.GetItemBarcodesAsync(name, languageCode, Nothing)
    End Sub
    
    Public Overloads Sub GetItemBarcodesAsync(ByVal name As String, ByVal languageCode As String, ByVal userState As Object)
        If (Me.GetItemBarcodesOperationCompleted Is Nothing) Then
            Me.GetItemBarcodesOperationCompleted = AddressOf Me.OnGetItemBarcodesOperationCompleted
        End If
        Me.InvokeAsync("GetItemBarcodes", New Object() {name, languageCode}, Me.GetItemBarcodesOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetItemBarcodesOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetItemBarcodesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetItemBarcodesCompleted(Me, New GetItemBarcodesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The request has the same shape as GetItems, but the reply is a single nullable element, so a
    ''' nil reply yields Nothing instead of an array.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IProductMetadataSharingService/GetSingleItem", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetSingleItem(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal barcode As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal languageCode As String, ByVal bLoadImages As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal bLoadImagesSpecified As Boolean) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ItemMetaData
        Dim results() As Object = Me.Invoke("GetSingleItem", New Object() {barcode, languageCode, bLoadImages, bLoadImagesSpecified})
        Return CType(results(0),ItemMetaData)
    End Function
    
    Public Overloads Sub GetSingleItemAsync(ByVal barcode As String, ByVal languageCode As String, ByVal bLoadImages As Boolean, ByVal bLoadImagesSpecified As Boolean)
        Me.GetSingleItemAsync(barcode, languageCode, bLoadImages, bLoadImagesSpecified, Nothing)
    End Sub
    
    Public Overloads Sub GetSingleItemAsync(ByVal barcode As String, ByVal languageCode As String, ByVal bLoadImages As Boolean, ByVal bLoadImagesSpecified As Boolean, ByVal userState As Object)
        If (Me.GetSingleItemOperationCompleted Is Nothing) Then
            Me.GetSingleItemOperationCompleted = AddressOf Me.OnGetSingleItemOperationCompleted
        End If
        Me.InvokeAsync("GetSingleItem", New Object() {barcode, languageCode, bLoadImages, bLoadImagesSpecified}, Me.GetSingleItemOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetSingleItemOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetSingleItemCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetSingleItemCompleted(Me, New GetSingleItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Cancels the pending asynchronous call that was started with this same userState object. Its
    ''' Completed event then reports Cancelled, and reading Result on a lookup's args throws.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
    
    ''' <summary>
    ''' Only host localhost, compared without regard to case, on port 1024 or higher counts as
    ''' local. Example: localhost on port 8080 gives True, while localhost on port 80 gives False,
    ''' as does any other host name on any port, including a numeric loopback address.
    ''' </summary>
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        ' Nothing is treated as not local, so it never reaches the Uri constructor.
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        ' This throws UriFormatException for a relative or malformed string, and neither caller
        ' catches it.
        Dim wsUri As System.Uri = New System.Uri(url)
        ' Uri.Port fills in the scheme's default port when none is written, so an http URL without
        ' a port reads as 80 and fails this test.
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class

''' <summary>
''' Carries one product as exchanged with the service. The three Specified flags decide whether ID,
''' IsModeratorItem and Rating appear in outgoing XML, and the serializer sets them when those
''' elements arrive, so a new object omits these three until its flags are set to True.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.7905"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ProductMetadataSharingProject")>  _
Public Class ItemMetaData
    
    Private barcodeField As String
    
    Private idField As Integer
    
    Private idFieldSpecified As Boolean
    
    Private imageField() As Byte
    
    Private isModeratorItemField As Boolean
    
    Private isModeratorItemFieldSpecified As Boolean
    
    Private measureField As String
    
    Private nameField As String
    
    Private ratingField As Integer
    
    Private ratingFieldSpecified As Boolean
    
    ''' <summary>
    ''' Nothing is written as an explicit nil element rather than left out. The same holds for
    ''' Image, Measure and Name.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property Barcode() As String
        Get
            Return Me.barcodeField
        End Get
        Set
            Me.barcodeField = value
        End Set
    End Property
    
    Public Property ID() As Integer
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property
    
    ''' <summary>
    ''' A value assigned to ID is not sent unless this flag is also True.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property IDSpecified() As Boolean
        Get
            Return Me.idFieldSpecified
        End Get
        Set
            Me.idFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Raw image bytes are carried as base64 text inside the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=true)>  _
    Public Property Image() As Byte()
        Get
            Return Me.imageField
        End Get
        Set
            Me.imageField = value
        End Set
    End Property
    
    Public Property IsModeratorItem() As Boolean
        Get
            Return Me.isModeratorItemField
        End Get
        Set
            Me.isModeratorItemField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property IsModeratorItemSpecified() As Boolean
        Get
            Return Me.isModeratorItemFieldSpecified
        End Get
        Set
            Me.isModeratorItemFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property Measure() As String
        Get
            Return Me.measureField
        End Get
        Set
            Me.measureField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    Public Property Rating() As Integer
        Get
            Return Me.ratingField
        End Get
        Set
            Me.ratingField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Unless this is True, Rating stays out of outgoing XML even when it is nonzero. After a
    ''' response, it tells an absent rating apart from a rating of 0.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property RatingSpecified() As Boolean
        Get
            Return Me.ratingFieldSpecified
        End Get
        Set
            Me.ratingFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' Only the client class builds this, through the Friend constructor, from the
''' InvokeCompletedEventArgs results of a GetItems call.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.7905"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetItemsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the raw return slots of the call; only slot 0 is read.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' RaiseExceptionIfNecessary runs before results are touched. After a failure it throws a
    ''' TargetInvocationException wrapping the call's Error, and after a cancellation it throws
    ''' InvalidOperationException.
    ''' </summary>
    Public ReadOnly Property Result() As ItemMetaData()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),ItemMetaData())
        End Get
    End Property
End Class

''' <summary>
''' Same shape as GetItemsCompletedEventArgs, but for GetAllItems: Result throws on an error or a
''' cancellation and otherwise returns slot 0 as an ItemMetaData array.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.7905"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetAllItemsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As ItemMetaData()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),ItemMetaData())
        End Get
    End Property
End Class

''' <summary>
''' Same shape again, for GetItemBarcodes, with the same checks before slot 0 is cast.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.7905"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetItemBarcodesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As ItemMetaData()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),ItemMetaData())
        End Get
    End Property
End Class

''' <summary>
''' For GetSingleItem, Result returns one ItemMetaData, which is Nothing when the reply was nil,
''' after the same error and cancellation check.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.7905"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetSingleItemCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As ItemMetaData
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),ItemMetaData)
        End Get
    End Property
End Class
End Namespace
