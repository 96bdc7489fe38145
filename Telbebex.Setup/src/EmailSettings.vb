Imports System
Imports System.Text
Imports System.IO
Imports System.Net.Sockets
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Mail
Imports System.Security.Authentication
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization
Imports Telbebex.Common

''' <summary>
''' Holds one SMTP account's settings plus cached validation results. The five settings and
''' IsValidCredentials are the members XmlSerializer writes; every other public property is either
''' marked XmlIgnore or read-only.
''' </summary>
<Serializable(), XmlRoot(ElementName:="EmailSettings")> _
Public Class EmailSettings
    Implements ICloneable

#Region "Properties"

    Private m_Email As String
    Private m_Password As String
    Private m_SMTPServerHost As String
    Private m_SMTPServerPort As Nullable(Of Integer)
    ''' <summary>
    ''' New instances start with SSL on, so STARTTLS is attempted on non-465 ports unless this is
    ''' cleared.
    ''' </summary>
    Private m_SSL As Boolean = True

    Private m_IsEmailValid As Boolean
    Private m_IsSMTPValid As Boolean
    Private m_ValidatedEmail As MailAddress
    ''' <summary>
    ''' Nothing means "not yet tested", and only then does the IsValidCredentials getter contact the
    ''' server. The setters below store False rather than Nothing, so after an edit the getter
    ''' returns the cached False without a new server check until Nothing is assigned through
    ''' IsValidCredentials.
    ''' </summary>
    Private m_IsValidCredentials As Nullable(Of Boolean)
    ''' <summary>
    ''' Holds the text of the last failure (connect timeout, exception or unexpected reply). Nothing
    ''' clears it, so after a success it can still show an older error.
    ''' </summary>
    Private m_ErrorMessage As String

#End Region

#Region "Public Properties"

    Public Property Email() As String
        Get
            Return m_Email
        End Get
        Set(ByVal value As String)
            m_Email = value
            m_IsValidCredentials = False
        End Set
    End Property


    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal value As String)
            m_Password = value
            m_IsValidCredentials = False
        End Set
    End Property


    Public Property SMTPServerHost() As String
        Get
            Return m_SMTPServerHost
        End Get
        Set(ByVal value As String)
            m_SMTPServerHost = value
            m_IsValidCredentials = False
        End Set
    End Property


    Public Property SMTPServerPort() As Nullable(Of Integer)
        Get
            Return m_SMTPServerPort
        End Get
        Set(ByVal value As Nullable(Of Integer))
            m_SMTPServerPort = value
            m_IsValidCredentials = False
        End Set
    End Property


    Public Property SSL() As Boolean
        Get
            Return m_SSL
        End Get
        Set(ByVal value As Boolean)
            m_SSL = value
            m_IsValidCredentials = False
        End Set
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property HashCode() As Integer
        Get
            ' Uses the identity hash from RuntimeHelpers, so the value stays fixed for this object
            ' whatever its fields hold, and a Clone gets a different value.
            Return RuntimeHelpers.GetHashCode(Me)
        End Get
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property IsEmailValid() As Boolean
        Get
            ' Reading this property has a side effect: a successful parse replaces ValidatedEmail
            ' with the parsed MailAddress, while a failed parse leaves the previous ValidatedEmail
            ' in place.
            Try
                If Not IsNullOrWhiteSpace(m_Email) Then
                    m_ValidatedEmail = New MailAddress(m_Email)
                    m_IsEmailValid = True
                Else
                    m_IsEmailValid = False
                End If
            Catch ex As Exception
                m_IsEmailValid = False
            End Try

            Return m_IsEmailValid
        End Get
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property IsSMTPValid() As Boolean
        Get
            ' Example: a host with port 587 gives True, while a port of Nothing, 0 or -25 gives
            ' False; a Nothing port fails HasValue before the comparison runs.
            m_IsSMTPValid = Not IsNullOrWhiteSpace(m_SMTPServerHost) AndAlso m_SMTPServerPort.HasValue AndAlso (m_SMTPServerPort > 0)
            Return m_IsSMTPValid
        End Get
    End Property

    <XmlIgnore()> _
    Public Property ValidatedEmail() As MailAddress
        Get
            Return m_ValidatedEmail
        End Get
        Set(ByVal value As MailAddress)
            m_ValidatedEmail = value
        End Set
    End Property


    Public Property IsValidCredentials() As Nullable(Of Boolean)
        Get
            ' The local checks run first and short-circuit, so a bad address or a missing port
            ' returns False without touching the network or the cache.
            If Not IsEmailValid OrElse Not IsSMTPValid Then
                Return False
            End If

            ' Because this property is serialized, writing the object to XML can trigger this
            ' network check when the cache is Nothing.
            If Not m_IsValidCredentials.HasValue Then
                m_IsValidCredentials = ValidateCredentials()
            End If

            Return m_IsValidCredentials
        End Get
        Set(ByVal value As Boolean?)
            ' Assigning Nothing is the way to force a fresh server test on the next read.
            m_IsValidCredentials = value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return m_ErrorMessage
        End Get
    End Property

#End Region

#Region "Private Methods"

    Private Function ValidateCredentials() As Boolean
        Try
            Using client As New TcpClient()
                ' The nullable port is cast directly, relying on the getter having passed
                ' IsSMTPValid, which guarantees the port has a value.
                Dim result As IAsyncResult = client.BeginConnect(m_SMTPServerHost, CType(m_SMTPServerPort, Integer), Nothing, Nothing)
                ' Waits at most 4000 ms for the TCP connect. On timeout the pending connect is
                ' abandoned and the Using block disposes the client.
                Dim success As Boolean = result.AsyncWaitHandle.WaitOne(TimeSpan.FromMilliseconds(4000))
                If Not success Then
                    m_ErrorMessage = String.Concat("Failed to connect to port ", m_SMTPServerPort.ToString(), " at ", m_SMTPServerHost)
                    Return False
                End If

                ' EndConnect rethrows any connect error, such as a refused port or an unresolved
                ' host, and the Catch below turns it into ErrorMessage.
                client.EndConnect(result)
                ' Port 465 alone selects implicit TLS, where the handshake comes before the
                ' greeting. Every other port, including 587 and 2525, starts in plain text.
                If m_SMTPServerPort = 465 Then
                    Return ValidateCredentialsImplicitSSL(client)
                Else
                    Return ValidateCredentialsExplicitSSL(client)
                End If
            End Using


        Catch ex As Exception
            ' Exceptions from DNS, the TLS handshake, certificate rejection or reply parsing all
            ' end here, so callers get False plus a message rather than an exception.
            m_ErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' leaveInnerStreamOpen is False, so disposing the SslStream also closes the client's network
    ''' stream. The dialogue runs greeting 220, EHLO 250, AUTH LOGIN 334, user 334, password 235;
    ''' any other code stops with the server's reply in ErrorMessage.
    ''' </summary>
    Private Function ValidateCredentialsImplicitSSL(ByRef client As TcpClient) As Boolean
        Using tlsStream As New SslStream(client.GetStream(), False, AddressOf ValidateServerCertificate, Nothing)
            ' Allows TLS 1.0 to 1.2 and does not check certificate revocation. A failed handshake
            ' throws to ValidateCredentials.
            tlsStream.AuthenticateAsClient(m_SMTPServerHost, Nothing, SslProtocols.Tls Or SslProtocols.Tls11 Or SslProtocols.Tls12, False)

            If Not CheckResponse(tlsStream, 220) Then Return False
            SendData(client, tlsStream, "EHLO " + System.Net.Dns.GetHostName() + vbCrLf)
            If Not CheckResponse(tlsStream, 250) Then Return False
            SendData(client, tlsStream, "AUTH LOGIN" + vbCrLf)
            If Not CheckResponse(tlsStream, 334) Then Return False
            SendData(client, tlsStream, Convert.ToBase64String(Encoding.UTF8.GetBytes(m_Email)) + vbCrLf)
            If Not CheckResponse(tlsStream, 334) Then Return False
            SendData(client, tlsStream, Convert.ToBase64String(Encoding.UTF8.GetBytes(m_Password)) + vbCrLf)
            If Not CheckResponse(tlsStream, 235) Then Return False

            Return True
        End Using
    End Function

    ''' <summary>
    ''' This method owns the plain stream and disposes it in Finally, so the SslStream below is told
    ''' to leave it open.
    ''' </summary>
    Private Function ValidateCredentialsExplicitSSL(ByRef client As TcpClient) As Boolean
        Dim netStream As NetworkStream = client.GetStream()
        Try
            ' The server speaks first, with a 220 greeting, before any command is sent.
            If Not CheckResponse(netStream, 220) Then Return False
            SendData(client, netStream, "EHLO " + System.Net.Dns.GetHostName() + vbCrLf)
            If Not CheckResponse(netStream, 250) Then Return False
            If m_SSL Then
                SendData(client, netStream, "STARTTLS" + vbCrLf)
                ' After STARTTLS returns 220, the TLS handshake must run on the same socket before
                ' any further SMTP text is sent.
                If Not CheckResponse(netStream, 220) Then Return False

                Using tlsStream As New SslStream(client.GetStream(), True, AddressOf ValidateServerCertificate, Nothing)
                    ' Unlike the implicit path, this handshake requests certificate revocation
                    ' checking.
                    tlsStream.AuthenticateAsClient(m_SMTPServerHost, Nothing, SslProtocols.Tls Or SslProtocols.Tls11 Or SslProtocols.Tls12, True)
                    ' EHLO is repeated because the server discards the earlier session state once
                    ' TLS starts.
                    SendData(client, tlsStream, "EHLO " + System.Net.Dns.GetHostName() + vbCrLf)
                    If Not CheckResponse(tlsStream, 250) Then Return False
                    SendData(client, tlsStream, "AUTH LOGIN" + vbCrLf)
                    If Not CheckResponse(tlsStream, 334) Then Return False
                    SendData(client, tlsStream, Convert.ToBase64String(Encoding.UTF8.GetBytes(m_Email)) + vbCrLf)
                    If Not CheckResponse(tlsStream, 334) Then Return False
                    SendData(client, tlsStream, Convert.ToBase64String(Encoding.UTF8.GetBytes(m_Password)) + vbCrLf)
                    If Not CheckResponse(tlsStream, 235) Then Return False

                    Return True
                End Using
            End If

            ' Reached only when SSL is False. The credentials then go base64-encoded over the
            ' unencrypted connection, and base64 is reversible.
            SendData(client, netStream, "AUTH LOGIN" + vbCrLf)
            If Not CheckResponse(netStream, 334) Then Return False
            SendData(client, netStream, Convert.ToBase64String(Encoding.UTF8.GetBytes(m_Email)) + vbCrLf)
            If Not CheckResponse(netStream, 334) Then Return False
            SendData(client, netStream, Convert.ToBase64String(Encoding.UTF8.GetBytes(m_Password)) + vbCrLf)
            If Not CheckResponse(netStream, 235) Then Return False

            Return True
        Finally
            If netStream IsNot Nothing Then netStream.Dispose()
        End Try
    End Function

    Private Shared Function ValidateServerCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal policyErrors As SslPolicyErrors) As Boolean
        ' Accepts a certificate only when the chain, name and availability checks all passed. Any
        ' policy error makes AuthenticateAsClient throw.
        Return policyErrors = SslPolicyErrors.None
    End Function

    Private Function CheckResponse(ByRef dataStream As Stream, ByVal expectedCode As Integer) As Boolean
        If dataStream Is Nothing Then
            Return False
        End If

        Dim [response] As String = ReadMessageFromStream(dataStream)
        ' The reply code is the first three characters, so "250-SIZE" and "250 OK" both yield 250.
        ' A reply shorter than three characters or with a non-numeric start throws, and
        ' ValidateCredentials catches it.
        Dim responseCode As Integer = Convert.ToInt32([response].Substring(0, 3))
        If responseCode <> expectedCode Then
            ' On a mismatch, the whole raw reply, including multi-line parts and the trailing
            ' CRLF, becomes ErrorMessage.
            m_ErrorMessage = [response]
        End If

        Return responseCode = expectedCode
    End Function

    ''' <summary>
    ''' Does nothing if either argument is Nothing; data must already carry its CRLF terminator.
    ''' </summary>
    Public Sub SendData(ByRef client As TcpClient, ByRef stream As Stream, ByVal data As String)
        If (client Is Nothing) OrElse (stream Is Nothing) Then Exit Sub

        ' Encodes the string twice, once for the bytes and once for the length; both calls produce
        ' the same content.
        stream.Write(Encoding.UTF8.GetBytes(data), 0, Encoding.UTF8.GetBytes(data).Length)
        stream.Flush()
    End Sub

    Private Function ReadMessageFromStream(ByRef dataStream As Stream) As String
        ' VB array bounds are inclusive, so this buffer holds 1025 bytes.
        Dim buffer As Byte() = New Byte(1024) {}
        Dim sb As New StringBuilder()
        Dim bytes As Integer = (-1)

        ' Reads until the text ends with CRLF and its last line is a final reply line, or until
        ' Read returns 0. Example: "250-host\r\n250 OK\r\n" trims to "250-host\r\n250 OK", whose
        ' last line "250 OK" has a space at index 3, so reading stops; a last line of "250-SIZE"
        ' keeps reading.
        Do
            bytes = dataStream.Read(buffer, 0, buffer.Length)
            Dim textDecoder As Decoder = Encoding.UTF8.GetDecoder()

            Dim chars As Char() = New [Char](textDecoder.GetCharCount(buffer, 0, bytes) - 1) {}
            textDecoder.GetChars(buffer, 0, bytes, chars, 0)
            sb.Append(chars)
            Dim text As String = sb.ToString()
            If text.EndsWith(vbCrLf) Then
                Dim trimmed As String = text.Substring(0, text.Length - 2)
                Dim lastLine As String = trimmed.Substring(trimmed.LastIndexOf(vbLf) + 1)
                ' A last line under four characters also ends the reply.
                If lastLine.Length < 4 OrElse lastLine(3) <> "-"c Then
                    Exit Do
                End If
            End If
        Loop While bytes <> 0
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Returns True when any of SSL, port, password, host or email differs; ValidatedEmail and the
    ''' cached results are ignored. When either side is Nothing, the result is True only if exactly
    ''' one side is Nothing.
    ''' </summary>
    Public Overloads Shared Operator <>(ByVal obj1 As EmailSettings, ByVal obj2 As EmailSettings) As Boolean
        If obj1 Is Nothing OrElse obj2 Is Nothing Then Return Compare(obj1, obj2, True)

        Return (Compare(obj1.m_SSL, obj2.m_SSL) OrElse _
                    Compare(obj1.m_SMTPServerPort, obj2.m_SMTPServerPort)) OrElse _
               (Compare(obj1.m_Password, obj2.m_Password) OrElse _
                    Compare(obj1.m_SMTPServerHost, obj2.m_SMTPServerHost)) OrElse _
               Compare(obj1.m_Email, obj2.m_Email)
    End Operator

    ''' <summary>
    ''' Both Nothing counts as equal (False) and exactly one Nothing as different (True). With
    ''' complex False, two values are compared by late-bound &lt;&gt; on their runtime types, so
    ''' boxed 587 against 465 gives True. With complex True and two non-null values, control falls
    ''' through and the default False is returned.
    ''' </summary>
    Private Overloads Shared Function Compare(ByVal obj1 As Object, ByVal obj2 As Object, Optional ByVal complex As Boolean = False) As Boolean
        If (obj1 Is Nothing) AndAlso (obj2 Is Nothing) Then
            Return False
        End If

        If ((obj1 Is Nothing) AndAlso Not (obj2 Is Nothing)) OrElse _
         (Not (obj1 Is Nothing) AndAlso (obj2 Is Nothing)) Then
            Return True
        End If

        If Not complex Then
            Return (obj1 <> obj2)
        End If
    End Function

    Public Overloads Shared Operator =(ByVal obj1 As EmailSettings, ByVal obj2 As EmailSettings) As Boolean
        ' Defined as the negation of <>, so comparing Nothing with Nothing gives True.
        Return Not (obj1 <> obj2)
    End Operator
#End Region

#Region "ICloneable"
    Public Function Clone() As Object Implements ICloneable.Clone
        ' Shallow copy: the cached validation flags, ErrorMessage and the same ValidatedEmail
        ' reference all carry over into the clone.
        Return Me.MemberwiseClone()
    End Function
#End Region

End Class
