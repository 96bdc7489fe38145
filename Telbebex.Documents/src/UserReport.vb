' Reads a user report definition, either an XML file or an encrypted .mur file, into a
' UserReportDetails record for listing. The constructor only checks that the file exists, throwing
' if it does not. GetUserReportDetails does all the reading, again on each call. Dispose has
' nothing to release. GetResource strips the carets from captions, types and descriptions that are
' marked with exactly two carets.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common
Imports System.IO

Public Class UserReport : Implements IDisposable

    Private m_filePath As String

    Public Sub New(ByVal filePath As String)
        disposedValue = False
        m_filePath = filePath
        ' Unlike ExcelDocument, a missing file throws here instead of being reported.
        If Not File.Exists(filePath) Then Throw New Exception("File " & filePath & " not found.")
    End Sub

    ' IDisposable
    Private disposedValue As Boolean ' To detect redundant calls
    ''' <summary>
    ''' No resources are held, so this only records that disposal has run.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


    Public Function GetUserReportDetails() As UserReportDetails
        Dim reportDetails As UserReportDetails
        Dim userReportDataSet As DataSet
        Dim userReportDataRow As DataRow

        reportDetails = New UserReportDetails
        userReportDataSet = New DataSet
        ' The last three characters, lower-cased, choose the format: mur files are decrypted into
        ' memory first, and others are read as plain XML. A path shorter than three characters
        ' makes Substring throw.
        If m_filePath.Substring(m_filePath.Length - 3).ToLower = "mur" Then
            userReportDataSet.ReadXml(DecryptMURFile(m_filePath))
        Else
            userReportDataSet.ReadXml(m_filePath)
        End If

        reportDetails.FilePath = Path.GetFileName(m_filePath)
        reportDetails.ViewType = ReportResultViewType.Preview
        reportDetails.Country = String.Empty

        ' Requires a Report table with at least one row, and only its first row is read. Absent
        ' optional columns give empty strings, -1 for DatabaseType and 0 for UserLevel.
        userReportDataRow = userReportDataSet.Tables("Report").Rows(0)

        reportDetails.Caption = GetResource(userReportDataRow("Caption").ToString)
        If userReportDataRow.Table.Columns.Contains("Type") Then
            reportDetails.Type = GetResource(userReportDataRow("Type").ToString)
        Else
            reportDetails.Type = String.Empty
        End If

        If userReportDataRow.Table.Columns.Contains("Description") Then
            reportDetails.Description = GetResource(userReportDataRow("Description").ToString)
        Else
            reportDetails.Description = String.Empty
        End If

        If userReportDataRow.Table.Columns.Contains("DatabaseType") Then
            reportDetails.DatabaseType = CType(userReportDataRow("DatabaseType"), DatabaseType)
        Else
            reportDetails.DatabaseType = CType(-1, DatabaseType)
        End If

        If userReportDataRow.Table.Columns.Contains("UserLevel") Then
            reportDetails.UserLevel = CType(userReportDataSet.Tables("Report").Rows(0)("UserLevel"), Integer)
        Else
            reportDetails.UserLevel = 0
        End If

        If userReportDataRow.Table.Columns.Contains("Author") Then
            reportDetails.Author = userReportDataRow("Author").ToString
        Else
            reportDetails.Author = String.Empty
        End If

        If userReportDataRow.Table.Columns.Contains("Country") Then
            reportDetails.Country = userReportDataRow("Country").ToString
        Else
            reportDetails.Country = String.Empty
        End If

        If userReportDataRow.Table.Columns.Contains("NoFilters") Then
            ' NoFilters becomes True only when the column exists, is not DBNull and converts to
            ' True. Otherwise it keeps the structure's default of False.
            reportDetails.NoFilters = Not IsDBNull(userReportDataRow("NoFilters")) AndAlso CType(userReportDataRow("NoFilters"), Boolean)
        End If
        userReportDataRow = Nothing

        Return reportDetails
    End Function

    ''' <summary>
    ''' Strips carets only when value contains exactly two of them: ^Caption^ becomes Caption, while
    ''' a^b and ^a^b^ are returned unchanged. Each loop pass finds the next caret at or after
    ''' numCaret and moves just past it. For ^Caption^ the passes land at 1 and 9, then IndexOf from
    ''' 9 returns -1, so the loop ends with countCaret at 2.
    ''' </summary>
    Friend Shared Function GetResource(ByVal value As String) As String
        Dim result As String = value

        Dim countCaret As Integer = 0
        Dim numCaret As Integer = 0
        While value.IndexOf("^", numCaret) > -1 Or numCaret > value.Length
            numCaret = value.IndexOf("^", numCaret) + 1
            countCaret += 1
        End While
        If countCaret = 2 Then
            result = value.Replace("^", "")
        End If
        Return result
    End Function

    Public Structure UserReportDetails
        Dim Caption As String
        Dim Description As String
        Dim Type As String
        Dim FilePath As String
        Dim Country As String
        Dim DatabaseType As DatabaseType
        Dim UserLevel As Integer
        Dim ViewType As ReportResultViewType
        Dim Author As String
        Dim NoFilters As Boolean
    End Structure

    ''' <summary>
    ''' The file is opened with read access only, so it need not be
    ''' writable. The returned stream holds the decrypted bytes.
    ''' </summary>
    Private Function DecryptMURFile(ByVal sFileName As String) As System.IO.MemoryStream
        ' The whole file is read into a buffer sized from its length before decrypting.
        Dim fs As New FileStream(sFileName, FileMode.Open, FileAccess.Read)
        Dim arr(fs.Length - 1) As Byte
        fs.Read(arr, 0, arr.Length)
        fs.Close()

        arr = Crypto.DecryptArray(arr)

        Dim ms As New System.IO.MemoryStream(arr)

        ms.Read(arr, 0, arr.Length)

        ' The Read above left the position at the end. ReadXml needs to start from the first byte.
        ms.Position = 0

        Return ms
    End Function

End Class
