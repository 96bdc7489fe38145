Imports System.IO
Imports Telbebex.Setup

''' <summary>
''' Brings a saved Print Center configuration to the current form: its data is read into the
''' tables and columns of the default configuration, so files of older versions get the columns
''' added since and typed values. Without a saved configuration the default one is used.
''' Changed tells that the result differs from the file and should be saved.
''' </summary>
Public Class Conversion : Implements IDisposable

    Private m_source As DataSet
    Private m_result As DataSet
    Private m_config As Configuration
    Private m_changed As Boolean

    Public Sub New(ByVal configDataSet As DataSet, ByVal config As Configuration)
        m_source = configDataSet
        m_config = config
    End Sub

    Public ReadOnly Property ConfigDataset() As DataSet
        Get
            Return m_result
        End Get
    End Property

    Public ReadOnly Property Changed() As Boolean
        Get
            Return m_changed
        End Get
    End Property

    Public Shared Function AssemblyVersion() As String
        Return GetType(Conversion).Assembly.GetName.Version.ToString
    End Function

    Public Sub Convert()
        Dim resourceStream As Stream = GetType(Conversion).Assembly.GetManifestResourceStream("Telbebex.Documents." & m_config.ActiveCountryAbbreviation() & ".xml")
        If resourceStream Is Nothing Then resourceStream = GetType(Conversion).Assembly.GetManifestResourceStream("Telbebex.Documents.BG.xml")
        m_result = New DataSet
        m_result.ReadXml(resourceStream)
        resourceStream.Close()

        If m_source Is Nothing Then
            m_changed = True
        Else
            Dim version As String = String.Empty
            If m_source.Tables.Contains("Properties") AndAlso m_source.Tables("Properties").Rows.Count > 0 Then
                version = m_source.Tables("Properties").Rows(0).Item("Version").ToString
            End If
            m_changed = version <> AssemblyVersion()

            Dim writer As New StringWriter
            m_source.WriteXml(writer)
            m_result = m_result.Clone
            m_result.ReadXml(New StringReader(writer.ToString), XmlReadMode.IgnoreSchema)
        End If
        If m_result.Tables("Properties").Rows.Count = 0 Then m_result.Tables("Properties").Rows.Add(AssemblyVersion())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_source = Nothing
        m_result = Nothing
    End Sub

End Class
