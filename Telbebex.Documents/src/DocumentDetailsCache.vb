Imports System.IO
Imports Telbebex.Common

''' <summary>
''' Details of the documents in the program's Documents, Templates and UsersReports folders, by
''' file name. A file is read the first time its name is asked for; unknown names give empty
''' details.
''' </summary>
Friend Class DocumentDetailsCache

    ''' <summary>
    ''' Keyed by file name ignoring case, so a.rpt and A.RPT share one entry.
    ''' </summary>
    Private m_details As New Dictionary(Of String, PrintCenter.DocumentDetails)(StringComparer.OrdinalIgnoreCase)

    Public ReadOnly Property DocumentDetails(ByVal fileName As String) As PrintCenter.DocumentDetails
        Get
            ' Whatever ReadDetails returns is kept, even after a failure, so a name is not read
            ' again.
            If Not m_details.ContainsKey(fileName) Then m_details(fileName) = ReadDetails(fileName)
            Return m_details(fileName)
        End Get
    End Property

    ''' <summary>
    ''' Looks in Documents, Templates and UsersReports in that order. When a name exists in several
    ''' folders, the later folder's values overwrite the earlier ones, and fields a later folder
    ''' doesn't set keep their earlier values.
    ''' </summary>
    Private Function ReadDetails(ByVal fileName As String) As PrintCenter.DocumentDetails
        Dim details As New PrintCenter.DocumentDetails
        Dim filePath As String
        Try
            filePath = Path.Combine(Path.Combine(Application.StartupPath, "Documents"), fileName)
            If File.Exists(filePath) Then
                ' Using closes and disposes the report once its summary has been read.
                Using document As New CrystalReportsDocument(filePath)
                    With document.GetCrystalDocumentDetails
                        details.Name = .Caption
                        details.Description = .Description
                        details.Country = .Country
                        details.VisualStyle = .VisualStyle
                        details.Author = .Author
                    End With
                End Using
                details.DocumentType = PrintCenter.TExternalElementType.CrystalDocument
            End If
            filePath = Path.Combine(Path.Combine(Application.StartupPath, "Templates"), fileName)
            If File.Exists(filePath) Then
                With ExcelDocument.GetExcelDocumentDetails(filePath)
                    details.Name = .Caption
                    details.Description = .Description
                    details.Country = .Country
                    details.VisualStyle = .VisualStyle
                    details.Author = .Author
                End With
                details.DocumentType = PrintCenter.TExternalElementType.ExcelDocument
            End If
            filePath = Path.Combine(Path.Combine(Application.StartupPath, "UsersReports"), fileName)
            If File.Exists(filePath) Then
                With New UserReportsDocument(filePath, Nothing).GetUserDocumentsDetails
                    details.Name = .Caption
                    details.Description = .Description
                    details.Country = .Country
                    details.VisualStyle = .VisualStyle
                    details.UserLevel = .UserLevel
                    details.DatabaseType = .DatabaseType
                    details.NoFilters = .NoFilters
                End With
                details.DocumentType = PrintCenter.TExternalElementType.UserReportsDocument
            End If
            ' Reached only when no exception was thrown. After an exception, the error is logged
            ' and the details come back as far as they were filled, without Path. A name found in
            ' no folder gives details holding only Path.
            details.Path = fileName
        Catch ex As Exception
            CommonModule.WriteError(ex, "Telbebex.Documents.DocumentDetailsCache.ReadDetails(" & fileName & ")")
        End Try
        Return details
    End Function

End Class
