Imports System.Configuration
Imports System.Net
Imports System.Threading

''' <summary>
''' The client of the club's product look-up: a request is sent to the look-up's address (the
''' ClubTelbebexUrl setting of the program's App.config) on a worker thread, and
''' ClubRequestCompleted reports its answer, or the error that stopped it.
''' </summary>
Public Class ClubTelbebexClient
    Implements IDisposable

    Public Enum TEndPoints
        ReadItemEP
        Get_One = ReadItemEP
    End Enum

    ''' <summary>
    ''' The answer's HTTP status and body.
    ''' </summary>
    Public Class ClubRequestResult
        Public StatusCode As HttpStatusCode
        Public Content As Object
    End Class

    Public Class ClubRequestCompletedEventArgs
        Inherits EventArgs
        Public RequestType As TEndPoints
        Public RequestResult As ClubRequestResult
        Public Exception As Exception
    End Class

    Public Event ClubRequestCompleted(ByVal sender As Object, ByVal e As ClubRequestCompletedEventArgs)

    Private ReadOnly m_Url As String
    Private m_RequestType As TEndPoints
    Private m_Context As SynchronizationContext

    Public Sub New()
        Me.New(ConfigurationManager.AppSettings("ClubTelbebexUrl"))
    End Sub

    Public Sub New(ByVal url As String)
        m_Url = url
    End Sub

    Public Property RequestType() As TEndPoints
        Get
            Return m_RequestType
        End Get
        Set(ByVal value As TEndPoints)
            m_RequestType = value
        End Set
    End Property

    ''' <summary>
    ''' Posts the body to the end point of RequestType; the event is raised on the caller's thread
    ''' when it has a synchronization context (a window's), else on the worker.
    ''' </summary>
    Public Sub SendAsync(ByVal body As String)
        Dim requestType As TEndPoints = m_RequestType
        m_Context = SynchronizationContext.Current
        ThreadPool.QueueUserWorkItem(Sub() Send(requestType, body))
    End Sub

    Private Sub Send(ByVal requestType As TEndPoints, ByVal body As String)
        Dim args As New ClubRequestCompletedEventArgs With {.RequestType = requestType}
        Try
            If String.IsNullOrEmpty(m_Url) Then Throw New InvalidOperationException("The product look-up has no address (ClubTelbebexUrl).")
            Using web As New WebClient()
                web.Encoding = System.Text.Encoding.UTF8
                Dim answer As String = web.UploadString(m_Url.TrimEnd("/"c) & "/" & requestType.ToString(), body)
                args.RequestResult = New ClubRequestResult With {.StatusCode = HttpStatusCode.OK, .Content = answer}
            End Using
        Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse
            args.RequestResult = New ClubRequestResult With {.StatusCode = CType(ex.Response, HttpWebResponse).StatusCode, .Content = String.Empty}
        Catch ex As Exception
            args.Exception = ex
        End Try
        If m_Context Is Nothing Then
            RaiseEvent ClubRequestCompleted(Me, args)
        Else
            m_Context.Post(Sub(state) RaiseEvent ClubRequestCompleted(Me, args), Nothing)
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Context = Nothing
    End Sub

End Class

''' <summary>
''' The form in which the look-up's requests travel: the fields joined and encrypted.
''' </summary>
Public NotInheritable Class ClubTelbebexEncrypt

    Private Sub New()
    End Sub

    Public Shared Function Encrypt(ByVal fields() As String) As String
        Return Crypto.EncryptText(String.Join("|", fields))
    End Function

End Class

Namespace Models

    ''' <summary>
    ''' One product as the look-up answers it.
    ''' </summary>
    Public Class SingleGoodModel
        Public Name As String = String.Empty
        Public Barcode As String = String.Empty
    End Class

End Namespace
