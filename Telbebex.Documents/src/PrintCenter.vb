' Keeps a per-country XML configuration that maps entry points to documents and printers, and uses
' it to print, preview or email output built from a source DataSet. The design-time constructor
' fills lookup tables and a dummy source for an editor. The print-time constructor takes the
' caller's source and calls Load, which reads the saved file, passes it through Conversion and
' adds runtime-only tables and columns. Print filters the Document rows for an entry and the
' active user, may let the user choose, and then dispatches each row by document type and copies
' mode. Around each output it toggles an IsOriginal flag in the source's Configuration table.
' Shared fields carry the email mode, the entry ID and the Zambia tax-document flags across these
' calls.
Imports System.Drawing
Imports System.Drawing.Printing
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports System.Data
Imports System.IO
Imports System.Text
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Data
Imports Telbebex.Setup
Imports System.Reflection
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Disposal releases the helper tables and both datasets and drops the references to the database
''' and configuration objects.
''' </summary>
Public Class PrintCenter : Implements IDisposable

#Region " Members "

    ''' <summary>
    ''' Carries document metadata between the editor and this class. AddDocument reads Path,
    ''' DocumentType and NoFilters, and EditDocument also reads ID. GetCurrentDocumentDetails fills
    ''' only ID, Path, DocumentType and NoFilters and leaves the other fields at their defaults.
    ''' </summary>
    Public Structure DocumentDetails
        Public ID As Integer
        Public Name As String
        Public Path As String
        Public Description As String
        Public Group As String
        Public DocumentType As TExternalElementType
        Public Country As String
        Public VisualStyle As TDocStyles
        Public UserLevel As Integer
        Public DatabaseType As CommonModule.DatabaseType
        Public Author As String
        Public NoFilters As Boolean
    End Structure

    ''' <summary>
    ''' Values are stored as integers in the Document table's Action column. ActiveDocuments counts
    ''' only Print (0) and Preview (1) as active. A row holding Choose (2) makes Print show
    ''' ChooseDocumentForm first, and None (-1) rows are skipped.
    ''' </summary>
    Public Enum TDocumentAction
        None = -1
        Print = 0
        Preview = 1
        Choose = 2
    End Enum

    ''' <summary>
    ''' Print and GetDocumentStreamCollection apply this setting only to the first processed
    ''' document of an entry. Later documents are output once.
    ''' </summary>
    Public Enum TDocumentCopies
        Original = 0
        Copy = 1
        OriginalAndCopy = 2
        OriginalAndTwoCopies = 3
    End Enum

    ''' <summary>
    ''' Stored as integer text in the Type column. FullPath gives a subfolder only to values 0, 1
    ''' and 3. UsersReport and DirectDBLGridReport reach the Case Else branches of the dispatch
    ''' methods, and those branches throw.
    ''' </summary>
    Public Enum TExternalElementType
        CrystalDocument = 0
        ExcelDocument = 1
        ExternalApplication = 2
        UserReportsDocument = 3
        UsersReport = 4
        DirectDBLGridReport = 5
    End Enum

    ''' <summary>
    ''' ConfigFileName joins this base name with the active country abbreviation and ".xml".
    ''' </summary>
    Private Const _configFileName As String = "PrintCenterConfig"
    ''' <summary>
    ''' Holds the Document, Printer and Properties tables from the file, plus the Entry table and
    ''' display columns that CustomizeConfigDataSet adds at run time.
    ''' </summary>
    Private dsConfig As New DataSet
    ''' <summary>
    ''' Data the documents bind to. The design-time constructor replaces it with the embedded dummy
    ''' source, and SetSourceDataSetIsOriginalValue writes into its Configuration table.
    ''' </summary>
    Private dsSource As New DataSet
    Private m_config As Configuration
    Private m_dbApp As Database
    Private m_usersTable As DataTable
    Private m_printersTable As DataTable
    Private m_possibleActions As DataTable
    ''' <summary>
    ''' True only after the constructor that receives a source DataSet. CustomizeConfigDataSet then
    ''' skips the display columns, which also means Available, DocumentName and DocumentType are
    ''' absent in print mode.
    ''' </summary>
    Private m_printMode As Boolean
    Private m_documentCopies As TDocumentCopies
    ''' <summary>
    ''' The print-time constructor sets this to Nothing. Only GetDocumentName reads it, and
    ''' CustomizeConfigDataSet calls GetDocumentName only outside print mode.
    ''' </summary>
    Private m_cache As New DocumentDetailsCache
    ''' <summary>
    ''' Set by Print. GetOperationAcct and SetEmailProperties branch on it, so it must hold the
    ''' current entry before either runs.
    ''' </summary>
    Private m_entryID As Integer
    ''' <summary>
    ''' Email state machine. Print and Preview request an email, EmailHasBeenSent advances the state
    ''' after a send, and PrintAndSend makes the print entry points return at once.
    ''' </summary>
    Private m_printAndSendEmail As PrintAndSendEmail = PrintAndSendEmail.None
    ''' <summary>
    ''' Set by SetDocTypeTextZambia to the IsOriginal value seen before rendering. The Crystal print
    ''' paths write it back afterwards.
    ''' </summary>
    Private m_isOriginalTaxDocument As Boolean
    ''' <summary>
    ''' Becomes True in SetDocTypeTextZambia for Zambia invoice, debit or credit layouts, and
    ''' nothing in this class sets it back to False.
    ''' </summary>
    Private m_isTaxDocument As Boolean
    ''' <summary>
    ''' Copied from the current Document row in Print and passed on to the user-report preview.
    ''' </summary>
    Private m_NoFilters As Boolean
#End Region

#Region " Properties "

    ''' <summary>
    ''' The setter replaces the whole dataset, so the caller's dataset should already have the
    ''' runtime tables if editor code relies on them.
    ''' </summary>
    Public Property ConfigurationDataSet() As DataSet
        Get
            Return dsConfig
        End Get
        Set(ByVal value As DataSet)
            dsConfig = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only: later print calls bind whatever dataset was assigned last.
    ''' </summary>
    Public WriteOnly Property SourceDataSet() As DataSet
        Set(ByVal value As DataSet)
            dsSource = value
        End Set
    End Property

    ''' <summary>
    ''' Filled only by the design-time constructor. It is Nothing after the print-time constructor
    ''' or when no database was given.
    ''' </summary>
    Public ReadOnly Property ActiveUsersTable() As DataTable
        Get
            Return m_usersTable
        End Get
    End Property

    Public ReadOnly Property PossibleActions() As DataTable
        Get
            Return m_possibleActions
        End Get
    End Property

    Public ReadOnly Property InstalledPrintersTable() As DataTable
        Get
            Return m_printersTable
        End Get
    End Property

    ''' <summary>
    ''' Depends on m_config, so it is valid only after a constructor has assigned it. For example,
    ''' if the abbreviation is "BG", the result is PrintCenterConfigBG.xml in the application data
    ''' folder.
    ''' </summary>
    Public ReadOnly Property ConfigFileName() As String
        Get
            Return IO.Path.Combine(GetApplicationDataPath, _configFileName + m_config.ActiveCountryAbbreviation() + ".xml")
        End Get
    End Property

    Public ReadOnly Property DefaultConfigStream() As Stream
        Get
            Dim resourceStream As Stream = Nothing
            ' The embedded default is chosen by country abbreviation. If no resource exists under
            ' that name, the BG resource is used instead.
            resourceStream = Me.GetType().Assembly.GetManifestResourceStream("Telbebex.Documents." & m_config.ActiveCountryAbbreviation() & ".xml")
            If resourceStream Is Nothing Then resourceStream = Me.GetType().Assembly.GetManifestResourceStream("Telbebex.Documents.BG.xml")

            Return resourceStream
        End Get
    End Property

    Public ReadOnly Property DummySourceStream() As Stream
        Get
            Dim resourceStream As Stream = Nothing

            ' USA, CANADA and KANADA share the US dummy source. Every other country uses the
            ' general one.
            Select Case m_config.Country
                Case CommonModule.TCountry.USA, CommonModule.TCountry.CANADA, CommonModule.TCountry.KANADA
                    resourceStream = Me.GetType().Assembly.GetManifestResourceStream("Telbebex.Documents.DummySourceUS.xml")
                Case Else
                    resourceStream = Me.GetType().Assembly.GetManifestResourceStream("Telbebex.Documents.DummySource.xml")
            End Select

            Return resourceStream
        End Get
    End Property

    Public Property DocumentCopies() As TDocumentCopies
        Get
            Return m_documentCopies
        End Get
        Set(ByVal value As TDocumentCopies)
            m_documentCopies = value
        End Set
    End Property

#End Region

#Region " Constructors and destructor "

    ''' <summary>
    ''' Design-time setup. Load is not called, so dsConfig stays empty until the caller sets
    ''' ConfigurationDataSet or calls LoadFrom or RestoreDefaultConfig. The document cache stays
    ''' available for name lookups.
    ''' </summary>
    Sub New(ByVal dbApp As Database, ByVal currentConfig As Configuration)
        m_printMode = False
        m_config = currentConfig
        m_dbApp = dbApp
        ' Gives previews made from the editor some data to bind to. m_config must already be
        ' assigned because DummySourceStream reads its Country.
        dsSource.ReadXml(DummySourceStream)
        FillActiveUsersTable()
        FillPossibleActions()
        FillInstalledPrintersTable()
        m_documentCopies = TDocumentCopies.Original
    End Sub

    ''' <summary>
    ''' Print-time setup. m_config and the source must be assigned before Load, because
    ''' ConfigFileName and FullPath read m_config.
    ''' </summary>
    Sub New(ByVal sourceDataSet As DataSet, ByVal dbApp As Database, ByVal currentConfig As Configuration)
        m_printMode = True
        dsSource = sourceDataSet
        m_cache = Nothing
        m_dbApp = dbApp
        m_config = currentConfig
        Load()
        m_documentCopies = TDocumentCopies.Original
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Not m_usersTable Is Nothing Then m_usersTable.Dispose()
                If Not m_printersTable Is Nothing Then m_printersTable.Dispose()
                If Not m_possibleActions Is Nothing Then m_possibleActions.Dispose()
                If Not dsConfig Is Nothing Then dsConfig.Dispose()
                If Not dsSource Is Nothing Then dsSource.Dispose()
            End If

            If Not dsConfig Is Nothing Then dsConfig = Nothing
            If Not dsSource Is Nothing Then dsSource = Nothing
            If Not m_dbApp Is Nothing Then m_dbApp = Nothing
            If Not m_config Is Nothing Then m_config = Nothing
        End If
        Me.disposedValue = True
    End Sub

#End Region

#Region " Public Functions "

    ''' <summary>
    ''' Advances the email state through the ByRef argument. Preview becomes None, Print becomes
    ''' PrintAndSend, and every other value is left as it is.
    ''' </summary>
    Public Shared Sub EmailHasBeenSent(ByRef printAndSendEmail As PrintAndSendEmail)
        If printAndSendEmail = PrintAndSendEmail.Preview Then
            printAndSendEmail = PrintAndSendEmail.None
        ElseIf printAndSendEmail = PrintAndSendEmail.Print Then
            printAndSendEmail = PrintAndSendEmail.PrintAndSend
        End If
    End Sub

    ''' <summary>
    ''' If no saved file exists, Conversion receives Nothing. In both cases its ConfigDataset
    ''' replaces dsConfig before the runtime tables are added.
    ''' </summary>
    Public Sub Load()
        ' LoadFrom merges the file into the dataset that dsConfig already holds.
        If IO.File.Exists(ConfigFileName) Then
            LoadFrom(ConfigFileName)
        Else
            dsConfig = Nothing
        End If

        Dim config As New Conversion(dsConfig, m_config)
        config.Convert()
        dsConfig = config.ConfigDataset
        CustomizeConfigDataSet()
        ' Or, not OrElse, makes ContainsInvalidUsers run even when Conversion reported a change,
        ' so stale user IDs are always reset before any save. Save writes a stripped copy, so the
        ' runtime additions are never persisted.
        If config.Changed Or ContainsInvalidUsers() Then
            Save()
        End If
        config.Dispose()
    End Sub

    ''' <summary>
    ''' Reassigns every Document row whose UserID no longer matches a row in Users to 0, which means
    ''' all users. It runs one database query for each row with a nonzero user and returns True if
    ''' any row was changed.
    ''' </summary>
    Private Function ContainsInvalidUsers() As Boolean
        Dim result As Boolean = False
        Dim userID As Integer = 0

        For Each row As DataRow In dsConfig.Tables("Document").Rows
            userID = CInt(row.Item("UserID"))
            If userID <> 0 Then
                If Not DoesUserExist(userID) Then
                    row.Item("UserID") = 0
                    result = True
                End If
            End If
        Next

        Return result
    End Function

    Private Function DoesUserExist(ByVal userID As Integer) As Boolean
        Dim result As Boolean = False
        ' The user ID is passed as a query parameter bound to the placeholder.
        If CInt(m_dbApp.ExecuteScalar("SELECT COUNT(1) FROM Users WHERE ID = ?", userID)) > 0 Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' Writes to the country-specific file in the application data folder.
    ''' </summary>
    Public Sub Save()
        SaveAs(ConfigFileName)
    End Sub

    ''' <summary>
    ''' A missing file is ignored without error, and ReadXml adds to the current contents rather
    ''' than replacing them.
    ''' </summary>
    Public Sub LoadFrom(ByVal filePath As String)
        If File.Exists(filePath) Then
            dsConfig.ReadXml(filePath)
        End If
    End Sub

    ''' <summary>
    ''' Writes a copy with the Entry table, its relation and the display-only columns removed. The
    ''' live dataset keeps them.
    ''' </summary>
    Public Sub SaveAs(ByVal filePath As String)
        ClearConfigDataSet().WriteXml(filePath)
    End Sub

    ''' <summary>
    ''' Discards the in-memory configuration, reads the embedded default for the country and adds
    ''' the runtime tables again. Nothing is written to disk until Save is called.
    ''' </summary>
    Public Sub RestoreDefaultConfig()
        dsConfig = New DataSet
        dsConfig.ReadXml(DefaultConfigStream)
        CustomizeConfigDataSet()
    End Sub

    ''' <summary>
    ''' Print document
    ''' </summary>
    ''' <param name="entryKey">Document entry alias</param>
    ''' <remarks></remarks>
    Public Sub Print(ByVal entryKey As String, Optional ByVal printAndSendEmailMode As PrintAndSendEmail = PrintAndSendEmail.None)
        ' Past this guard, only the next line assigns the mode. Once an email sent in Print mode
        ' sets PrintAndSend, this overload returns at once for the rest of the instance's life.
        If m_printAndSendEmail = PrintAndSendEmail.PrintAndSend Then Return ' Already processing
        m_printAndSendEmail = printAndSendEmailMode
        ' Returns -1 when the key is not in the embedded EntryPoints resource.
        m_entryID = GetEntryID(entryKey)
        ' Must run after m_entryID is set, because the attachment name and subject are chosen by
        ' entry ID.
        SetEmailProperties()

        Print(m_entryID)
    End Sub

    ''' <summary>
    ''' Print document
    ''' </summary>
    ''' <param name="entryID">Document entry ID</param>
    ''' <remarks></remarks>
    Public Sub Print(ByVal entryID As Integer)
        Dim errorPrintingCase As Boolean = False

        Try
            m_entryID = entryID

            If Not dsSource Is Nothing Then
                Dim view As New DataView(dsConfig.Tables("Document"))
                ' For entry 19 and active user 5, the filter is "EntryID = 19 AND (UserID = 0 OR
                ' UserID = 5)".
                view.RowFilter = "EntryID = " & entryID & " AND (UserID = 0 OR UserID = " & m_config.ActiveUserID & ")"
                Dim documentsTable As DataTable = view.ToTable
                view.Dispose()
                Dim actionView As New DataView(documentsTable)
                ' Action 2 is TDocumentAction.Choose.
                actionView.RowFilter = "Action = 2"

                ' The dialog hands back its own table, and that table replaces the filtered rows
                ' for the rest of the run.
                If actionView.Count > 0 Then
                    Dim choose As New ChooseDocumentForm
                    choose.DocumentsTable = documentsTable
                    choose.EntryID = entryID
                    choose.ShowDialog()
                    documentsTable = choose.DocumentsTable
                End If
                actionView.Dispose()

                ' Nothing is output unless at least one row is set to Print or Preview.
                If (documentsTable.Rows.Count > 0) AndAlso (ActiveDocuments(documentsTable)) Then
                    Dim printView As New DataView(dsConfig.Tables("Printer"))
                    Dim i As Integer = 0

                    Dim isTaxPrinted As Boolean = False

                    For i = 0 To documentsTable.Rows.Count - 1
                        ' An email sent in Print mode moves the state to PrintAndSend, and the
                        ' loop then stops, so later documents of the entry are not processed.
                        If m_printAndSendEmail = PrintAndSendEmail.PrintAndSend Then Exit For
                        Dim extElementType = CInt(documentsTable.Rows(i).Item("Type"))
                        Dim filePath = FullPath(CStr(documentsTable.Rows(i).Item("FilePath")), CType(extElementType, TExternalElementType))
                        Dim documentAction = CType(documentsTable.Rows(i).Item("Action"), TDocumentAction)

                        ' Picks the Printer rows that belong to this document. ToTable passes a
                        ' separate table, so PrintDocument's replacement of "0" with the default
                        ' printer name does not reach dsConfig.
                        printView.RowFilter = "Document_Id = " & CStr(documentsTable.Rows(i).Item("Document_Id"))

                        ' Every document starts marked as an original, so a copy flag left by the
                        ' previous document does not carry over.
                        SetSourceDataSetIsOriginalValue(True)

                        ' Rows still holding Choose reach PrintDocument, whose Select handles only
                        ' Print and Preview, so they produce no output.
                        If (documentAction <> TDocumentAction.None) Then
                            ' Only printing section
                            If documentsTable.Columns.Contains("NoFilters") Then
                                m_NoFilters = If(Not IsDBNull(documentsTable.Rows(i).Item("NoFilters")) AndAlso CBool(documentsTable.Rows(i).Item("NoFilters")), True, False)
                            End If
                            ' The copies setting applies only to the first document that passes
                            ' this check. Each later document is output once, marked as original.
                            If Not isTaxPrinted Then

                                ' For OriginalAndTwoCopies, three outputs are made: the first with
                                ' IsOriginal 1 and the next two with 0. Each call overwrites
                                ' errorPrintingCase.
                                Select Case m_documentCopies
                                    Case TDocumentCopies.Original
                                        errorPrintingCase = PrintDocument(filePath, CType(extElementType, TExternalElementType), CType(documentAction, TDocumentAction), printView.ToTable)
                                        SetSourceDataSetIsOriginalValue(False)
                                    ' The flag is cleared before the single output, so that output
                                    ' is marked as a copy.
                                    Case TDocumentCopies.Copy
                                        SetSourceDataSetIsOriginalValue(False)
                                        errorPrintingCase = PrintDocument(filePath, CType(extElementType, TExternalElementType), CType(documentAction, TDocumentAction), printView.ToTable)
                                    Case TDocumentCopies.OriginalAndCopy
                                        errorPrintingCase = PrintDocument(filePath, CType(extElementType, TExternalElementType), CType(documentAction, TDocumentAction), printView.ToTable)
                                        SetSourceDataSetIsOriginalValue(False)
                                        errorPrintingCase = PrintDocument(filePath, CType(extElementType, TExternalElementType), CType(documentAction, TDocumentAction), printView.ToTable)
                                    Case TDocumentCopies.OriginalAndTwoCopies
                                        errorPrintingCase = PrintDocument(filePath, CType(extElementType, TExternalElementType), CType(documentAction, TDocumentAction), printView.ToTable)
                                        SetSourceDataSetIsOriginalValue(False)
                                        errorPrintingCase = PrintDocument(filePath, CType(extElementType, TExternalElementType), CType(documentAction, TDocumentAction), printView.ToTable)
                                        errorPrintingCase = PrintDocument(filePath, CType(extElementType, TExternalElementType), CType(documentAction, TDocumentAction), printView.ToTable)
                                End Select
                                isTaxPrinted = True
                            Else
                                errorPrintingCase = PrintDocument(filePath, CType(extElementType, TExternalElementType), CType(documentAction, TDocumentAction), printView.ToTable)
                            End If

                        End If
                    Next
                    printView.Dispose()

                End If
            End If

        Catch ex As Exception
            ' Any exception counts as a printing error, so the summary message below is still
            ' shown.
            ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenter.PrintCenter.Print(" & entryID & ")", "")
            errorPrintingCase = True
        End Try

        ' The message box has its own handler, so a failure while showing it is reported rather
        ' than thrown.
        Try
            If errorPrintingCase Then
                MIMessageBox.Show(Dictionary.GetResource("strErrorPrintingDocument"), Dictionary.GetResource("strAttention"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenter.PrintCenter.Print(" & entryID & ")", "")
        End Try
    End Sub

    ''' <summary>
    ''' Get collection of prepared print documents
    ''' </summary>
    ''' <param name="entryKey">Document entry alias</param>
    ''' <returns>Collection of prepared print documents</returns>
    ''' <remarks>Extract the print document from print center and create the document in memory stream. The returned collection contains Telbebex.Documents.CrystalReportsDocument object with document content (MemoryStream attached with ToStream method). The returned documents can be used for post processing (for example: send via email or fax)</remarks>
    Public Function GetDocumentStreamCollection(ByVal entryKey As String) As Collection
        Dim entryID As Integer
        Dim extElementType As Integer
        Dim docCollection As New Collection
        Dim filePath As String
        Dim isTaxPrinted As Boolean = False

        Dim view As DataView
        Dim documentsTable As DataTable

        entryID = GetEntryID(entryKey)

        view = New DataView(dsConfig.Tables("Document"))
        view.RowFilter = "EntryID = " & entryID & " AND (UserID = 0 OR UserID = " & m_config.ActiveUserID & ")"
        documentsTable = view.ToTable
        view.Dispose()

        For Each row As DataRow In documentsTable.Rows
            extElementType = CType(row.Item("Type"), Integer)
            filePath = FullPath(CType(row.Item("FilePath"), String), CType(extElementType, TExternalElementType))
            Dim documentAction As TDocumentAction = CType(CInt(row("Action")), TDocumentAction)

            ' 0 is TExternalElementType.CrystalDocument, so Excel, external and user-report rows
            ' are skipped.
            If (extElementType = 0) AndAlso (documentAction <> TDocumentAction.None) Then
                SetSourceDataSetIsOriginalValue(True)
                If Not isTaxPrinted Then

                    Select Case m_documentCopies
                        Case TDocumentCopies.Original
                            ' The document is disposed right after ToStream, so the stream added
                            ' to the collection must be usable on its own.
                            Dim xDoc As New CrystalReportsDocument(filePath, dsSource, m_config)
                            docCollection.Add(xDoc.ToStream)
                            If Not xDoc Is Nothing Then xDoc.Dispose()
                            SetSourceDataSetIsOriginalValue(False)
                        Case TDocumentCopies.Copy
                            SetSourceDataSetIsOriginalValue(False)
                            Dim xDoc As New CrystalReportsDocument(filePath, dsSource, m_config)
                            docCollection.Add(xDoc.ToStream)
                            If Not xDoc Is Nothing Then xDoc.Dispose()
                        Case TDocumentCopies.OriginalAndCopy
                            Dim xDoc2 As New CrystalReportsDocument(filePath, dsSource, m_config)
                            docCollection.Add(xDoc2.ToStream)
                            If Not xDoc2 Is Nothing Then xDoc2.Dispose()
                            SetSourceDataSetIsOriginalValue(False)
                            Dim xDoc1 As New CrystalReportsDocument(filePath, dsSource, m_config)
                            docCollection.Add(xDoc1.ToStream)
                            If Not xDoc1 Is Nothing Then xDoc1.Dispose()
                        Case TDocumentCopies.OriginalAndTwoCopies
                            Dim xDoc As New CrystalReportsDocument(filePath, dsSource, m_config)
                            docCollection.Add(xDoc.ToStream)
                            If Not xDoc Is Nothing Then xDoc.Dispose()
                            SetSourceDataSetIsOriginalValue(False)
                            Dim xDoc2 As New CrystalReportsDocument(filePath, dsSource, m_config)
                            docCollection.Add(xDoc2.ToStream)
                            ' ToStream is called twice on one document instance to produce the two
                            ' copy entries.
                            docCollection.Add(xDoc2.ToStream)
                            If Not xDoc2 Is Nothing Then xDoc2.Dispose()
                    End Select
                    isTaxPrinted = True
                Else
                    Dim xDoc As New CrystalReportsDocument(filePath, dsSource, m_config)
                    docCollection.Add(xDoc.ToStream)
                    If Not xDoc Is Nothing Then xDoc.Dispose()
                End If
            End If
        Next

        Return docCollection
    End Function

    ''' <summary>
    ''' Preview the document
    ''' </summary>
    ''' <param name="documentFilePath">Document file path</param>
    ''' <param name="type">External element type</param>
    ''' <remarks></remarks>
    Public Sub Preview(ByVal documentFilePath As String, ByVal type As TExternalElementType)
        Try
            Dim filePath As String = FullPath(documentFilePath, type)
            If IO.File.Exists(filePath) Then
                Select Case type
                    Case TExternalElementType.CrystalDocument
                        PreviewCrystalDocument(filePath)
                    Case TExternalElementType.ExcelDocument
                        PrintPreviewExcelDocument(filePath)
                    Case TExternalElementType.ExternalApplication
                        Dim app As New ExternalApplication(filePath, dsSource)
                        app.Print(GetDefaultPrinter, 1)
                    Case TExternalElementType.UserReportsDocument
                        PreviewUserReportsDocument(filePath)
                    Case Else
                        Throw New Exception("Unhandled document type.")
                End Select
            Else
                Throw New Exception("Document " & documentFilePath & " can't be found.")
            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenter.PrintCenter()", "")
            MIMessageBox.Show(Dictionary.GetResource("strNotAvalableDocument"), Dictionary.GetResource("strAttention"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Get current document details
    ''' </summary>
    ''' <param name="documentID">Document ID</param>
    ''' <returns>Document details</returns>
    ''' <remarks></remarks>
    Public Function GetCurrentDocumentDetails(ByVal documentID As Integer) As DocumentDetails
        Dim details As New DocumentDetails

        Dim view As New DataView(dsConfig.Tables("Document"))
        view.RowFilter = "Document_Id = " & documentID
        If view.Count > 0 Then
            details.ID = documentID
            details.Path = CStr(view(0).Row.Item("FilePath"))
            details.DocumentType = CType(view(0).Row.Item("Type"), TExternalElementType)
            ' A DBNull or False value gives False, and only a stored True gives True.
            details.NoFilters = If(IsDBNull(view(0).Row.Item("NoFilters")) OrElse (Not CBool(view(0).Row.Item("NoFilters"))), False, True)
        End If

        view.Dispose()

        Return details
    End Function

    ''' <summary>
    ''' Builds a three-line tooltip from caption, type and description. filePath is used as given,
    ''' not passed through FullPath. Types without a Case, including UserReportsDocument, return an
    ''' empty string.
    ''' </summary>
    Public Function GetDocumentToolTipDescription(ByVal filePath As String, ByVal type As TExternalElementType) As String
        Dim toolTipDescription As String = String.Empty
        Select Case type
            Case TExternalElementType.ExcelDocument
                Dim details As ExcelDocument.ExcelDocumentsDetails = ExcelDocument.GetExcelDocumentDetails(filePath, ExcelDocument.DocumentTypeStruct.All)
                toolTipDescription = details.Caption & ControlChars.CrLf & details.Type & ControlChars.CrLf & details.Description
            Case TExternalElementType.CrystalDocument
                Dim document As New CrystalReportsDocument(filePath)
                Dim details As CrystalReportsDocument.CrystalDocumentsDetails = document.GetCrystalDocumentDetails
                toolTipDescription = details.Caption & ControlChars.CrLf & details.Type & ControlChars.CrLf & details.Description
                document.Dispose()
            Case TExternalElementType.ExternalApplication
                Dim app As New ExternalApplication(filePath)
                Dim details As ExternalApplication.ExternalExeDetails = app.GetExternalExeDetails
                toolTipDescription = details.Caption & ControlChars.CrLf & details.Type & ControlChars.CrLf & details.Description
        End Select

        Return toolTipDescription
    End Function

    ''' <summary>
    ''' Adds a Document row with defaults of all users, Preview and Available, and a matching
    ''' Printer row that uses the default printer ("0") with one copy. Both rows go into the
    ''' in-memory configuration only.
    ''' </summary>
    Public Sub AddDocument(ByVal details As DocumentDetails, ByVal entryID As Integer)
        Dim filePath As String = FullPath(details.Path, details.DocumentType)

        Dim dRow As DataRow = dsConfig.Tables("Document").NewRow
        With dRow
            .Item("FilePath") = details.Path
            .Item("DocumentName") = GetDocumentName(filePath, details.DocumentType)
            ' Stored as integer text, so ExcelDocument is written as "1".
            .Item("Type") = CInt(details.DocumentType).ToString
            .Item("DocumentType") = GetDocumentType(details.DocumentType)
            .Item("EntryID") = entryID
            .Item("UserID") = 0
            .Item("Action") = CInt(TDocumentAction.Preview)
            .Item("Available") = True
            .Item("NoFilters") = details.NoFilters
        End With
        dsConfig.Tables("Document").Rows.Add(dRow)

        Dim pRow As DataRow = dsConfig.Tables("Printer").NewRow
        With pRow
            ' Document_Id is read back from the row just added, so the table must assign it when
            ' the row is added.
            .Item("Document_Id") = dsConfig.Tables("Document").Rows(dsConfig.Tables("Document").Rows.Count - 1).Item("Document_Id")
            .Item("Path") = "0"
            .Item("Copies") = 1
        End With
        dsConfig.Tables("Printer").Rows.Add(pRow)
    End Sub

    ''' <summary>
    ''' Rows.Find needs a primary key on the Document table, and details.ID must match an existing
    ''' row. EntryID, UserID and the Printer rows stay unchanged.
    ''' </summary>
    Public Sub EditDocument(ByVal details As DocumentDetails, ByVal previousAction As Integer)
        Dim filePath As String = FullPath(details.Path, details.DocumentType)

        Dim dRow As DataRow = dsConfig.Tables("Document").Rows.Find(details.ID)
        With dRow
            .Item("FilePath") = details.Path
            .Item("DocumentName") = GetDocumentName(filePath, details.DocumentType)
            .Item("Type") = CInt(details.DocumentType).ToString
            .Item("DocumentType") = GetDocumentType(details.DocumentType)
            .Item("Action") = previousAction
            .Item("Available") = True
            .Item("NoFilters") = details.NoFilters
        End With
    End Sub

    ''' <summary>
    ''' Redirects each Printer row whose printer is no longer installed to the default printer
    ''' ("0"). It warns once, whatever the number of rows changed.
    ''' </summary>
    Public Sub CheckForMissingPrinters()
        Dim missingPrinters As Boolean = False

        For Each row As DataRow In dsConfig.Tables("Printer").Rows
            If Not IsPrinterActive(CStr(row.Item("Path"))) Then
                row.Item("Path") = "0"
                missingPrinters = True
            End If
        Next

        If missingPrinters Then
            MIMessageBox.Show(Dictionary.GetResource("strMissingPrintersRedirection"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Reads the Available column, which CustomizeConfigDataSet adds only outside print mode. One
    ''' warning is shown if any row is marked unavailable.
    ''' </summary>
    Public Sub CheckForMissingDocuments()
        Dim missingDocuments As Boolean = False

        For Each row As DataRow In dsConfig.Tables("Document").Rows
            If Not CBool(row.Item("Available")) Then
                missingDocuments = True
                Exit For
            End If
        Next

        If missingDocuments Then
            MIMessageBox.Show(Dictionary.GetResource("strMissingDocuments"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
        End If
    End Sub

#End Region

#Region " Private functions "

    ''' <summary>
    ''' Returns True if output failed. When the document has no Printer rows, nothing happens and
    ''' the result is False.
    ''' </summary>
    Private Function PrintDocument(ByVal documentFilePath As String, ByVal type As TExternalElementType, ByVal action As TDocumentAction, ByVal printersTable As DataTable) As Boolean
        Dim errorPrinting As Boolean = False

        If printersTable.Rows.Count > 0 Then
            Select Case action
                Case TDocumentAction.Print
                    ' Do the printing silently
                    For i = 0 To printersTable.Rows.Count - 1
                        Dim printerPath As String = CStr(printersTable.Rows(i).Item("Path"))
                        Dim copiesNumber As Integer = CInt(printersTable.Rows(i).Item("Copies"))
                        ' "0" stands for the system default printer.
                        If printerPath = "0" Then printerPath = GetDefaultPrinter()
                        ' A row with zero copies is skipped, which keeps a printer in the
                        ' configuration without printing to it.
                        If copiesNumber > 0 Then
                            Try
                                PrintDocumentAnyType(documentFilePath, type, printerPath, copiesNumber)
                            Catch ex As Exception
                                errorPrinting = True
                                ErrorReport.ShowError(ex, "Telbebex.Documents.PrintCenter.PrintDocument()", "")

                            End Try
                        End If
                    Next
                Case TDocumentAction.Preview
                    ' Preview the document if needed
                    Try
                        ' "0" is replaced with the real printer name before the viewer gets the
                        ' table. This changes only the copy made in Print.
                        For Each row As DataRow In printersTable.Rows
                            If CStr(row.Item("Path")) = "0" Then
                                row.Item("Path") = GetDefaultPrinter()
                            End If
                        Next
                        PrintPreviewDocumentAnyType(documentFilePath, type, printersTable)
                    Catch ex As Exception
                        errorPrinting = True
                        ErrorReport.ShowError(ex, "Telbebex.Documents.PrintCenter.PrintDocument()", "")
                    End Try
            End Select
        End If

        Return errorPrinting
    End Function

    ''' <summary>
    ''' Makes sure the source has a Configuration table with an integer IsOriginal column and at
    ''' least one row, then writes 1 or 0. CType(True, Integer) gives -1 in Visual Basic, and Abs
    ''' turns that into 1. False gives 0.
    ''' </summary>
    Private Sub SetSourceDataSetIsOriginalValue(ByVal value As Boolean)
        If Not dsSource.Tables.Contains("Configuration") Then
            dsSource.Tables.Add("Configuration")
        End If
        If dsSource.Tables("Configuration").Columns.Contains("IsOriginal") Then
            ' Clears ReadOnly so the value can be written even if the column came in marked
            ' read-only.
            dsSource.Tables("Configuration").Columns("IsOriginal").ReadOnly = False
            ' This branch writes to row 0 without adding one, so it relies on the table already
            ' having a row.
            dsSource.Tables("Configuration").Rows(0).Item("IsOriginal") = System.Math.Abs(CType(value, Integer))
        Else
            dsSource.Tables("Configuration").Columns.Add(New DataColumn("IsOriginal", GetType(Integer)))
            If dsSource.Tables("Configuration").Rows.Count < 1 Then _
                dsSource.Tables("Configuration").Rows.Add(dsSource.Tables("Configuration").NewRow)
            dsSource.Tables("Configuration").Rows(0).Item("IsOriginal") = System.Math.Abs(CType(value, Integer))
        End If
    End Sub

    ''' <summary>
    ''' Prints without a viewer. Unknown types throw, and PrintDocument catches the exception and
    ''' records an error.
    ''' </summary>
    Private Sub PrintDocumentAnyType(ByVal filePath As String, ByVal type As TExternalElementType, ByVal printerPath As String, ByVal copiesNumber As Integer)
        Select Case type
            Case TExternalElementType.CrystalDocument
                PrintCrystalDocuments(filePath, printerPath, copiesNumber)
            Case TExternalElementType.ExcelDocument
                PrintExcelDocuments(filePath, printerPath, copiesNumber)
            Case TExternalElementType.ExternalApplication
                Dim app As New ExternalApplication(filePath, dsSource)
                app.Print(printerPath, copiesNumber)
            Case TExternalElementType.UserReportsDocument
                PrintUserReportsDocument(filePath, printerPath, copiesNumber)
            Case Else
                Throw New Exception("Unknown document type.")
        End Select
    End Sub

    ''' <summary>
    ''' Shows the viewer for the type, except that an external application is printed once to the
    ''' default printer.
    ''' </summary>
    Private Sub PrintPreviewDocumentAnyType(ByVal documentFilePath As String, ByVal type As TExternalElementType, ByVal printTable As DataTable)
        Select Case type
            Case TExternalElementType.CrystalDocument
                PrintPreviewCrystalDocument(documentFilePath, printTable)
            Case TExternalElementType.ExcelDocument
                PrintPreviewExcelDocument(documentFilePath, printTable)
            Case TExternalElementType.ExternalApplication
                Dim app As New ExternalApplication(documentFilePath, dsSource)
                app.Print(GetDefaultPrinter, 1)
            Case TExternalElementType.UserReportsDocument
                PrintPreviewUserReportsDocument(documentFilePath, printTable)
            Case Else
                Throw New Exception("Unhandled document type.")
        End Select
    End Sub

#End Region

#Region " Private filling members functions "

    ''' <summary>
    ''' The first row, "0", stands for all users and matches the UserID value 0 in the Document
    ''' rows. IDs are stored as text. Without a database the table stays Nothing, and the reader is
    ''' always closed.
    ''' </summary>
    Private Sub FillActiveUsersTable()
        Dim reader As IDataReader = Nothing
        Try
            If Not m_dbApp Is Nothing Then
                m_usersTable = New DataTable("ActiveUsers")
                m_usersTable.Columns.Add(New DataColumn("ID", GetType(String)))
                m_usersTable.Columns.Add(New DataColumn("Name", GetType(String)))
                m_usersTable.Rows.Add(New Object() {"0", Dictionary.GetResource("strAll")})
                reader = m_dbApp.ExecuteReader("SELECT ID,Name FROM users")
                While reader.Read
                    m_usersTable.Rows.Add(New Object() {CStr(reader.Item("ID")), CStr(reader.Item("Name"))})
                End While
            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenter.FillActiveUsersTable()", "")
        Finally
            If Not reader Is Nothing Then
                reader.Close()
                reader.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' IDs are the enum values as text: "-1", "1", "0" and "2", in the order None, Preview, Print,
    ''' Choose.
    ''' </summary>
    Private Sub FillPossibleActions()
        m_possibleActions = New DataTable("PossibleActions")
        m_possibleActions.Columns.Add(New DataColumn("ID", GetType(String)))
        m_possibleActions.Columns.Add(New DataColumn("Name", GetType(String)))

        m_possibleActions.Rows.Add(New Object() {CStr(CInt(TDocumentAction.None)), Dictionary.GetResource("strNoPrint")})
        m_possibleActions.Rows.Add(New Object() {CStr(CInt(TDocumentAction.Preview)), Dictionary.GetResource("btnPreview.Text")})
        m_possibleActions.Rows.Add(New Object() {CStr(CInt(TDocumentAction.Print)), Dictionary.GetResource("strAutoPrint")})
        m_possibleActions.Rows.Add(New Object() {CStr(CInt(TDocumentAction.Choose)), Dictionary.GetResource("strUsersChoise")})
    End Sub

    ''' <summary>
    ''' ID and Name are both the installed printer name, which is the value stored in Printer.Path.
    ''' "0" is added first for the default printer.
    ''' </summary>
    Private Sub FillInstalledPrintersTable()
        m_printersTable = New DataTable("InstalledPrinters")
        m_printersTable.Columns.Add(New DataColumn("ID", GetType(String)))
        m_printersTable.Columns.Add(New DataColumn("Name", GetType(String)))
        m_printersTable.Rows.Add(New Object() {"0", Dictionary.GetResource("mnuDefault.Text")})

        For Each printers As String In PrinterSettings.InstalledPrinters
            m_printersTable.Rows.Add(New Object() {printers, printers})
        Next
    End Sub

    ''' <summary>
    ''' Reads the embedded entry-point list and keeps only visible rows allowed for the country. It
    ''' translates each Name through Dictionary, and AcceptChanges leaves the rows unchanged for
    ''' later change tracking.
    ''' </summary>
    Private Function ReadEntryPointTable() As DataTable
        Dim fullEntryTable As DataTable = Nothing

        Dim resourceStream As Stream = Me.GetType().Assembly.GetManifestResourceStream("Telbebex.Documents.EntryPoints.xml")
        Dim [set] As New DataSet
        Dim visibleControl As String = "Visible = True"

        [set].ReadXml(resourceStream)
        ' For Poland the filter becomes "Visible = True AND Key <> 'Proform' AND Key <>
        ' 'InputControl'". Bulgaria keeps every visible entry, and every other country drops only
        ' InputControl.
        If Me.m_config.Country = CommonModule.TCountry.POLAND Then
            ' Skip Proforma invoice, Input control
            visibleControl &= " AND Key <> 'Proform' AND Key <> 'InputControl'"
        ElseIf Me.m_config.Country <> CommonModule.TCountry.BULGARIA Then
            ' Skip Input control
            visibleControl &= " AND Key <> 'InputControl'"
        End If
        With New DataView([set].Tables("Entry"))
            .RowFilter = visibleControl
            fullEntryTable = .ToTable
            .Dispose()
        End With

        [set].Clear()
        [set].Dispose()
        resourceStream.Close()
        resourceStream.Dispose()

        For Each row As DataRow In fullEntryTable.Rows
            row.Item("Name") = Dictionary.GetResource(row.Item("Name").ToString)
        Next
        fullEntryTable.AcceptChanges()

        Return fullEntryTable
    End Function

    ''' <summary>
    ''' Adds the runtime parts: the Entry table, the display columns (outside print mode), a default
    ''' of 1 for Copies, the Entry_Document relation and the Properties version stamp.
    ''' ClearConfigDataSet removes the Entry table, the relation and the display columns before
    ''' saving. Errors are reported and not thrown.
    ''' </summary>
    Private Sub CustomizeConfigDataSet()
        Try
            Dim entryTable As DataTable = ReadEntryPointTable()
            dsConfig.Tables.Add(entryTable)

            If Not m_printMode Then
                ' Adding a column that already exists throws, which works because saved files
                ' never contain these three columns. NoFilters is persisted, so it is added only
                ' when missing.
                dsConfig.Tables("Document").Columns.Add(New DataColumn("DocumentName", GetType(String)))
                dsConfig.Tables("Document").Columns.Add(New DataColumn("DocumentType", GetType(String)))
                dsConfig.Tables("Document").Columns.Add(New DataColumn("Available", GetType(Boolean)))
                If Not dsConfig.Tables("Document").Columns.Contains("NoFilters") Then
                    Dim noFilters As New DataColumn("NoFilters", GetType(Boolean))
                    noFilters.DefaultValue = False
                    dsConfig.Tables("Document").Columns.Add(noFilters)
                End If
                Dim filePath As String = String.Empty

                For Each row As DataRow In dsConfig.Tables("Document").Rows
                    filePath = FullPath(CStr(row.Item("FilePath")), CType(CInt(row.Item("Type")), TExternalElementType))
                    ' Available records whether the file exists at its full path.
                    ' CheckForMissingDocuments reads this column.
                    If IO.File.Exists(filePath) Then
                        row.Item("Available") = True
                    Else
                        row.Item("Available") = False
                    End If
                    row.Item("DocumentName") = GetDocumentName(filePath, CType(CInt(row.Item("Type")), TExternalElementType))
                    row.Item("DocumentType") = GetDocumentType(CType(CInt(row.Item("Type")), TExternalElementType))
                    Busy(True)
                Next
            End If

            ' New Printer rows then start with one copy.
            dsConfig.Tables("Printer").Columns("Copies").DefaultValue = 1

            ' The last argument, False, creates no constraints, so Document rows may point to
            ' entries that ReadEntryPointTable filtered out.
            dsConfig.Relations.Add(New DataRelation("Entry_Document", dsConfig.Tables("Entry").Columns("ID"), dsConfig.Tables("Document").Columns("EntryID"), False))
            If dsConfig.Tables.Contains("Properties") Then
                ' The version is stamped with the running assembly's version on every load, and
                ' the next save persists it.
                dsConfig.Tables("Properties").Rows(0).Item("Version") = Conversion.AssemblyVersion()
            Else
                Dim dt As New DataTable("Properties")
                dt.Columns.Add(New DataColumn("Version", GetType(String)))
                Dim dr As DataRow = dt.NewRow
                dr("Version") = Conversion.AssemblyVersion()
                dt.Rows.Add(dr)
                dsConfig.Tables.Add(dt)
            End If

        Catch ex As Exception
            ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenter.CustomizeConfigDataSet()", "")
        End Try
    End Sub

    ''' <summary>
    ''' Works on a copy so the live dataset keeps its runtime columns for the editor. The relation
    ''' is removed before the Entry table because a DataSet will not remove a table that still takes
    ''' part in a relation. Properties and NoFilters are kept.
    ''' </summary>
    Private Function ClearConfigDataSet() As DataSet
        Dim document As DataSet = dsConfig.Copy

        With document
            If .Relations.Contains("Entry_Document") Then .Relations.Remove("Entry_Document")
            If .Tables.Contains("Entry") Then .Tables.Remove("Entry")
            If .Tables("Document").Columns.Contains("DocumentName") Then .Tables("Document").Columns.Remove("DocumentName")
            If .Tables("Document").Columns.Contains("DocumentType") Then .Tables("Document").Columns.Remove("DocumentType")
            If .Tables("Document").Columns.Contains("Available") Then .Tables("Document").Columns.Remove("Available")
        End With

        Return document
    End Function

    ''' <summary>
    ''' Returns the full path when the file does not exist. Otherwise it takes the name from the
    ''' cache by file name or from the external application's caption, translates names starting
    ''' with "str" as resource keys, and appends the visual style. For example, a cached name
    ''' "strInvoice" with DocStyle02 becomes the translated name followed by the translated
    ''' strDocStyle02 in parentheses.
    ''' </summary>
    Private Function GetDocumentName(ByVal filePath As String, ByVal type As TExternalElementType) As String
        Dim documentName As String = filePath

        If IO.File.Exists(documentName) Then
            Dim visualStyle As TDocStyles = TDocStyles.Standart
            Select Case type
                Case TExternalElementType.CrystalDocument, TExternalElementType.ExcelDocument, TExternalElementType.UserReportsDocument
                    Dim dName As String = Path.GetFileName(filePath)
                    Dim details As DocumentDetails = m_cache.DocumentDetails(dName)
                    If Not (details.Name Is Nothing OrElse details.Name = String.Empty) Then
                        documentName = details.Name
                        visualStyle = details.VisualStyle
                    Else
                        documentName = filePath
                    End If
                Case TExternalElementType.ExternalApplication
                    Dim app As New ExternalApplication(documentName)
                    Dim details As ExternalApplication.ExternalExeDetails = app.GetExternalExeDetails
                    documentName = details.Caption
                Case Else
                    Throw New Exception("Unknown document type.")
            End Select

            If documentName.StartsWith("str") Then documentName = Dictionary.GetResource(documentName)

            Select Case visualStyle
                Case TDocStyles.DocStyle01
                    documentName = documentName & " (" & Dictionary.GetResource("strDocStyle01") & ")"
                Case TDocStyles.DocStyle02
                    documentName = documentName & " (" & Dictionary.GetResource("strDocStyle02") & ")"
                Case TDocStyles.DocStyle03
                    documentName = documentName & " (" & Dictionary.GetResource("strDocStyle03") & ")"
                Case TDocStyles.DocStyle04
                    documentName = documentName & " (" & Dictionary.GetResource("strDocStyle04") & ")"
                Case TDocStyles.DocStyle05
                    documentName = documentName & " (" & Dictionary.GetResource("strDocStyle05") & ")"
                Case TDocStyles.DocStyle06
                    documentName = documentName & " (" & Dictionary.GetResource("strDocStyle06") & ")"
                Case TDocStyles.DocStyle07
                    documentName = documentName & " (" & Dictionary.GetResource("strDocStyle07") & ")"
                Case TDocStyles.Special
                    documentName = documentName & " (" & Dictionary.GetResource("strSpecial") & ")"
            End Select
        End If

        Return documentName
    End Function

    ''' <summary>
    ''' Shared, so the editor can label a type without an instance. Types without a label throw.
    ''' </summary>
    Public Shared Function GetDocumentType(ByVal type As TExternalElementType) As String
        Dim documentType As String = String.Empty
        Select Case type
            Case TExternalElementType.CrystalDocument
                documentType = Dictionary.GetResource("strStandartDocument")
            Case TExternalElementType.ExcelDocument
                documentType = Dictionary.GetResource("strExcelDocument")
            Case TExternalElementType.ExternalApplication
                documentType = Dictionary.GetResource("strExternalApplication")
            Case TExternalElementType.UserReportsDocument
                documentType = Dictionary.GetResource("tabUsersDocuments.Text")
            Case Else
                Throw New Exception("Unknown document type.")
        End Select
        Return documentType
    End Function

    ''' <summary>
    ''' A new PrinterSettings starts with the system default printer's name.
    ''' </summary>
    Friend Function GetDefaultPrinter() As String
        Dim printSettings As New Drawing.Printing.PrinterSettings
        Return printSettings.PrinterName
    End Function

    ''' <summary>
    ''' Reads the embedded resource on every call. Unlike ReadEntryPointTable, it applies no Visible
    ''' or country filter, so hidden keys still resolve. It returns -1 when the key is absent.
    ''' </summary>
    Private Function GetEntryID(ByVal key As String) As Integer
        Dim entryID As Integer = -1
        Dim resourceStream As Stream = Me.GetType().Assembly.GetManifestResourceStream("Telbebex.Documents.EntryPoints.xml")
        Dim [set] As New DataSet

        [set].ReadXml(resourceStream)
        Dim view As New DataView([set].Tables("Entry"))
        view.RowFilter = "Key = '" & key & "'"
        If view.Count > 0 Then
            entryID = CInt(view(0).Row.Item("ID"))
        End If

        Return entryID
    End Function

    ''' <summary>
    ''' True as soon as one row holds Print (0) or Preview (1).
    ''' </summary>
    Private Function ActiveDocuments(ByVal documentsTable As DataTable) As Boolean
        Dim result As Boolean = False

        For Each row As DataRow In documentsTable.Rows
            If (CInt(row("Action")) >= 0) AndAlso (CInt(row("Action")) <= 1) Then
                result = True
                Exit For
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' "0" always counts as active because it means the default printer. Other names must match an
    ''' installed printer exactly.
    ''' </summary>
    Public Shared Function IsPrinterActive(ByVal printerName As String) As Boolean
        Dim isActive As Boolean = False

        If printerName = "0" Then
            isActive = True
        Else
            For Each printer As String In PrinterSettings.InstalledPrinters
                If printer = printerName Then
                    isActive = True
                    Exit For
                End If
            Next
        End If

        Return isActive
    End Function

    ''' <summary>
    ''' Crystal, Excel and user-report files sit in their own subfolders of the application path.
    ''' Other types combine with an empty string, which returns the stored name unchanged. For
    ''' example, "Invoice.rpt" as a Crystal document becomes ApplicationPath\Documents\Invoice.rpt.
    ''' Path.Combine returns fileName as it stands when it is already absolute.
    ''' </summary>
    Private Function FullPath(ByVal fileName As String, ByVal type As TExternalElementType) As String
        Dim documentPath As String = m_config.ApplicationPath
        Dim fullFileName As String = String.Empty
        Select Case type
            Case TExternalElementType.CrystalDocument
                fullFileName = IO.Path.Combine(documentPath, "Documents")
            Case TExternalElementType.ExcelDocument
                fullFileName = IO.Path.Combine(documentPath, "Templates")
            Case TExternalElementType.UserReportsDocument
                fullFileName = IO.Path.Combine(documentPath, "UsersReports")
        End Select
        fullFileName = IO.Path.Combine(fullFileName, fileName)

        Return fullFileName
    End Function

#End Region

#Region " Public printing functions "

#Region " Excel Export "

    ''' <summary>
    ''' In the Preview and Print email modes, the Excel document also receives a path in the
    ''' application data folder named after the current attachment. In other modes that path is
    ''' empty. The document is disposed even if printing throws.
    ''' </summary>
    Private Sub PrintExcelDocuments(ByVal filePath As String, ByVal printerPath As String, ByVal copiesNumber As Integer)
        If m_printAndSendEmail = PrintAndSendEmail.PrintAndSend Then Return ' Already processing
        Dim AccName As String = GetOperationAcct()
        Dim eDoc As New ExcelDocument(filePath, m_printAndSendEmail)
        Dim FullPath As String = String.Empty
        If (m_printAndSendEmail = PrintAndSendEmail.Preview OrElse m_printAndSendEmail = PrintAndSendEmail.Print) Then
            FullPath = IO.Path.Combine(CommonModule.GetApplicationDataPath, EmailProperties.AttachmentFileName)
        End If
        Try
            eDoc.PrintDocument(AccName, printerPath, copiesNumber, FullPath, m_printAndSendEmail)
        Finally
            If Not eDoc Is Nothing Then eDoc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' printTable is Nothing when called from Preview, which has no Printer rows.
    ''' </summary>
    Private Sub PrintPreviewExcelDocument(ByVal filePath As String, Optional ByVal printTable As DataTable = Nothing)
        If m_printAndSendEmail = PrintAndSendEmail.PrintAndSend Then Return ' Already processing
        Dim AccName As String = GetOperationAcct()
        Dim eDoc As New ExcelDocument(filePath, m_printAndSendEmail)
        Dim FullPath As String = String.Empty
        If (m_printAndSendEmail = PrintAndSendEmail.Preview OrElse m_printAndSendEmail = PrintAndSendEmail.Print) Then
            FullPath = IO.Path.Combine(CommonModule.GetApplicationDataPath, EmailProperties.AttachmentFileName)
        End If

        eDoc.PrintPreviewExcelDocument(AccName, printTable, FullPath, m_printAndSendEmail)
    End Sub

#End Region

    ''' <summary>
    ''' Invoice-type entries (19, 20, 21, 26 and 30) use InvoiceNo, and all others use ReceiptNo.
    ''' The result is empty when the column is missing or blank. The method reads row 0 of
    ''' OperationHeader, so that table needs at least one row.
    ''' </summary>
    Private Function GetOperationAcct() As String
        Dim acct As String = String.Empty
        Select Case m_entryID
            Case 19, 20, 21, 26, 30
                If dsSource.Tables("OperationHeader").Columns.Contains("InvoiceNo") AndAlso dsSource.Tables("OperationHeader").Rows(0).Item("InvoiceNo").ToString.Trim <> String.Empty Then
                    acct = dsSource.Tables("OperationHeader").Rows(0).Item("InvoiceNo").ToString.Trim
                End If
            Case Else
                If dsSource.Tables("OperationHeader").Columns.Contains("ReceiptNo") AndAlso dsSource.Tables("OperationHeader").Rows(0).Item("ReceiptNo").ToString.Trim <> String.Empty Then
                    acct = dsSource.Tables("OperationHeader").Rows(0).Item("ReceiptNo").ToString.Trim
                End If
        End Select
        Return acct
    End Function

    ''' <summary>
    ''' Sets the attachment name, subject and body for the current entry. Entry IDs without a Case
    ''' keep the previous name and subject.
    ''' </summary>
    Private Sub SetEmailProperties()
        Dim hidden_AccountingNo As String = String.Empty

        If dsSource.Tables.Contains("OperationHeader") Then
            Dim acct As String = GetOperationAcct()
            If acct <> String.Empty Then
                ' The number is padded to ten digits after a leading space, so entry 19 with
                ' invoice "123" gives "Invoice 0000000123.pdf". CLng throws if the number is not
                ' numeric.
                hidden_AccountingNo = " " & Format(CLng(acct), "0000000000")
            End If
        End If

        EmailProperties.IsMessageBox = False

        Select Case m_entryID
            Case 1
                EmailProperties.AttachmentFileName = String.Format("Purchase{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strDeliveryOp")
            Case 2 'Реализация
                EmailProperties.AttachmentFileName = String.Format("Sale{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strSaleOp")
            Case 3 'Брак
                EmailProperties.AttachmentFileName = String.Format("Waste{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strWasteOp")
            Case 4 'Ревизия
                EmailProperties.AttachmentFileName = String.Format("Stock Taking{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strRevisionTooltip")
            Case 5 'Производство
                EmailProperties.AttachmentFileName = String.Format("Manufacture{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("ProductionCustomForm.Text")
            Case 6 'Сложно производство
                EmailProperties.AttachmentFileName = String.Format("Complex Manufacture{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strComplexProductionTooltip")
            Case 7 'Тотално производство
                EmailProperties.AttachmentFileName = String.Format("Total Production{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("mnuEditAdminAutoProduce.Text")
            Case 8 'Прехвърляне
                EmailProperties.AttachmentFileName = String.Format("Transfer{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strTransferTooltip")
            Case 9 'Отписване
                EmailProperties.AttachmentFileName = String.Format("Write-Off{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strWriteoff")
            Case 10 'Заявка
                EmailProperties.AttachmentFileName = String.Format("Request for Purchase{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strRPTRequest")
            Case 11 'Запитване
                EmailProperties.AttachmentFileName = String.Format("Offer{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strRPTOffer")
            Case 12
                EmailProperties.AttachmentFileName = String.Format("Proforma Invoice{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strProform")
            Case 13 'Стоки консигнация
                EmailProperties.AttachmentFileName = String.Format("Consignment{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strConsigGivingTooltip")
            Case 14
                EmailProperties.AttachmentFileName = String.Format("Sales on Consignment{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strHelpConsigAcct")
            Case 15 'Връщане от контрагент на стоки на консигнация
                EmailProperties.AttachmentFileName = String.Format("Consignment return{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strConsignmentReturn")
            Case 16 'Поръчка
                EmailProperties.AttachmentFileName = String.Format("Order{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strOrderOp")
            Case 17 'Гаранционна карта
                EmailProperties.AttachmentFileName = String.Format("Warranty Card{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strWarrantyCard")
            Case 18 'Рекламация
                EmailProperties.AttachmentFileName = String.Format("Refund{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("mnuOperRefund.Text")
            Case 19 'Фактура
                EmailProperties.AttachmentFileName = String.Format("Invoice{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strInvoice")
            Case 20 'Издадено дебитно известие
                EmailProperties.AttachmentFileName = String.Format("Issued Debit Note{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("mnuOperDebitNote.Text")
            Case 21 'Издадено кредитно известие
                EmailProperties.AttachmentFileName = String.Format("Issued Credit Note{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strCreditNote")
            Case 22 'Промяна на цени
                EmailProperties.AttachmentFileName = String.Format("Change Prices{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strChangePricesTooltip")
            Case 23 'Опис по партиди
                EmailProperties.AttachmentFileName = String.Format("Lot list{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strLotList")
            Case 24 'Плащане
                EmailProperties.AttachmentFileName = String.Format("Payment{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("btnPay.Text")
            Case 25 'Аванс
                EmailProperties.AttachmentFileName = String.Format("Аdvance payment{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("AdvancePaymentForm.Text")
            Case 26, 30
                EmailProperties.AttachmentFileName = String.Format("Receive invoice{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strHelpReceiveInvoice")
            Case 27 'Приходен касов ордер
                EmailProperties.AttachmentFileName = String.Format("Credit cash order{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strRPTCreditOrder")
            Case 28 'Разходен касов ордер
                EmailProperties.AttachmentFileName = String.Format("Debit cash order{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strRPTExpenseOrder")
            Case 29
                EmailProperties.AttachmentFileName = String.Format("Revaluation{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strHelpRevaluation")
            Case 31
                EmailProperties.AttachmentFileName = String.Format("Price change after purchase{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strPurchasePriceChange")

            Case 32 'Получено кредитно
                EmailProperties.AttachmentFileName = String.Format("Received Credit Note{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strReceivedCreditNote")
            Case 33 'Получено дебитно
                EmailProperties.AttachmentFileName = String.Format("Received Debit Note{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strReceivedDebitNote")
            Case 34 ' Групово плащане
                EmailProperties.AttachmentFileName = String.Format("Group payment{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("strGroupPayments")
            Case 35 'Входящ контрол
                EmailProperties.AttachmentFileName = String.Format("Input control{0}.pdf", hidden_AccountingNo)
                EmailProperties.Subject = Dictionary.GetResource("mnuOperManagementInputControl.Text")
        End Select

        ' The body repeats the subject and the attachment name on two lines.
        EmailProperties.Body = EmailProperties.Subject & vbNewLine & EmailProperties.AttachmentFileName
    End Sub

#Region "Crystal Report"

    ''' <summary>
    ''' None and Preview send the document to the printer. Preview and Print also export it to PDF
    ''' and queue an email, so Preview both prints and emails here. In the email modes errors become
    ''' a red status message, and in the other modes they are thrown to PrintDocument.
    ''' </summary>
    Private Sub PrintCrystalDocuments(ByVal filePath As String, ByVal printerPath As String, ByVal copiesNumber As Integer)
        If m_printAndSendEmail = PrintAndSendEmail.PrintAndSend Then Return ' Already processing

        Dim doc As New CrystalReportsDocument(filePath, dsSource, m_config)

        SetDocTypeTextZambia(doc)
        Try
            If m_printAndSendEmail = PrintAndSendEmail.None OrElse m_printAndSendEmail = PrintAndSendEmail.Preview Then
                doc.PrintDocument(printerPath, copiesNumber)
            End If

            If m_printAndSendEmail = PrintAndSendEmail.Preview OrElse m_printAndSendEmail = PrintAndSendEmail.Print Then
                ' The form is shown only when the report has parameters, so the user can fill them
                ' before export.
                If doc.ReportDocument.ParameterFields.Count > 0 Then 'Open form if report has paramer filds
                    Dim f As New CrystalReportsForm(doc, String.Empty)
                    f.ShowDialog()
                    f.Dispose()
                End If

                EmailProperties.AttachmentStream = ExportCrystalReport(doc.ReportDocument, CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
                ' A clone is queued and the shared properties are replaced with a fresh object, so
                ' the next document cannot alter the queued message. No state object is passed,
                ' and the message travels through EmailQueue.
                EmailQueue.Enqueue(EmailProperties.Clone)
                EmailProperties = New EmailFields

                Threading.ThreadPool.QueueUserWorkItem(AddressOf Email.SendMailTask, Nothing)

                ' After sending, Preview becomes None and Print becomes PrintAndSend, which stops
                ' further output in this run.
                EmailHasBeenSent(m_printAndSendEmail)
            End If

            ' Restores the IsOriginal value that SetDocTypeTextZambia saw before it forced the
            ' flag to 1.
            If m_config.Country = CommonModule.TCountry.ZAMBIA AndAlso m_isTaxDocument Then
                SetSourceDataSetIsOriginalValue(m_isOriginalTaxDocument)
            End If
        Catch ex As Exception

            If m_printAndSendEmail = PrintAndSendEmail.Preview OrElse m_printAndSendEmail = PrintAndSendEmail.Print Then
                SetMDITempStatusWithColor(String.Format(Dictionary.GetResource("strErrorEmailSend"), EmailProperties.AttachmentFileName), Color.Red)
            Else
                Throw
            End If
        Finally
            If Not doc Is Nothing Then doc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Binds the source after adding the logo to OperationHeader, then shows the viewer and waits
    ''' until it closes.
    ''' </summary>
    Private Sub PreviewCrystalDocument(ByVal filePath As String)
        If dsSource.Tables.Contains("OperationHeader") Then AddLogoColumn(dsSource.Tables("OperationHeader"))
        Dim doc As New CrystalReportsDocument(filePath, dsSource, m_config)

        Dim f As New CrystalReportsForm(doc, String.Empty)
        f.ShowDialog()
        f.Dispose()
        If Not doc Is Nothing Then doc.Dispose()
    End Sub

    ''' <summary>
    ''' Adds a byte-array Picture column if it is missing and loads the whole logo file into row 0.
    ''' An empty LogoName leaves the column empty. Errors are reported and not thrown.
    ''' </summary>
    Private Sub AddLogoColumn(ByRef table As DataTable)
        Try
            If Not table.Columns.Contains("Picture") Then
                table.Columns.Add("Picture", Type.GetType("System.Byte[]"))
            End If

            Dim strLogoFullFileName As String = m_config.LogoName
            If strLogoFullFileName = String.Empty Then
                Exit Sub
            End If

            Dim m_FileReader As New BinaryReader(New FileStream(strLogoFullFileName, FileMode.Open, FileAccess.Read))
            Dim m_LogoImage As Byte() = m_FileReader.ReadBytes(Convert.ToInt32(m_FileReader.BaseStream.Length))
            m_FileReader.Close()
            table.Rows(0).Item("Picture") = m_LogoImage
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenter.AddLogoColumn()", "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the viewer unless the mode is Print. In Print mode the form appears only if the report
    ''' has parameters. In Preview and Print the document is then exported and emailed. Unlike
    ''' PrintCrystalDocuments, errors in the None mode are not rethrown.
    ''' </summary>
    Private Sub PrintPreviewCrystalDocument(ByVal filePath As String, ByVal printTable As DataTable)
        If m_printAndSendEmail = PrintAndSendEmail.PrintAndSend Then Return ' Already processing

        Dim doc As New CrystalReportsDocument(filePath, dsSource, m_config)

        SetDocTypeTextZambia(doc)

        If Not m_printAndSendEmail = PrintAndSendEmail.Print Then
            Dim f As New CrystalReportsForm(doc, printTable)
            f.ShowDialog()
            f.Dispose()
        End If

        Try
            If m_printAndSendEmail = PrintAndSendEmail.Preview OrElse m_printAndSendEmail = PrintAndSendEmail.Print Then
                If m_printAndSendEmail = PrintAndSendEmail.Print AndAlso doc.ReportDocument.ParameterFields.Count > 0 Then
                    Dim f1 As New CrystalReportsForm(doc, printTable)
                    f1.ShowDialog()
                    f1.Dispose()
                End If

                EmailProperties.AttachmentStream = ExportCrystalReport(doc.ReportDocument, CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
                EmailQueue.Enqueue(EmailProperties.Clone)
                EmailProperties = New EmailFields

                Threading.ThreadPool.QueueUserWorkItem(AddressOf Email.SendMailTask, Nothing)

                EmailHasBeenSent(m_printAndSendEmail)
            End If
            If m_config.Country = CommonModule.TCountry.ZAMBIA AndAlso m_isTaxDocument Then
                SetSourceDataSetIsOriginalValue(m_isOriginalTaxDocument)
            End If
        Catch ex As Exception

            If m_printAndSendEmail = PrintAndSendEmail.Preview OrElse m_printAndSendEmail = PrintAndSendEmail.Print Then
                SetMDITempStatusWithColor(String.Format(Dictionary.GetResource("strErrorEmailSend"), EmailProperties.AttachmentFileName), Color.Red)
            End If
        Finally
            If Not doc Is Nothing Then doc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Only for Zambia: layouts whose file name contains Invoice, Debit or Credit count as tax
    ''' documents. The method saves the current IsOriginal, forces it to 1 for rendering, and when
    ''' the saved value was a copy it relabels the first text object showing the translated original
    ''' label with the translated copy label.
    ''' </summary>
    Private Sub SetDocTypeTextZambia(ByRef crDoc As CrystalReportsDocument)
        If m_config.Country <> CommonModule.TCountry.ZAMBIA Then Exit Sub
        Dim cr_file As String = IO.Path.GetFileNameWithoutExtension(crDoc.GetFullFilePath)
        If cr_file.Contains("Invoice") OrElse cr_file.Contains("Debit") OrElse cr_file.Contains("Credit") Then
            m_isTaxDocument = True
            m_isOriginalTaxDocument = True
            If dsSource.Tables.Contains("Configuration") AndAlso dsSource.Tables("Configuration").Columns.Contains("IsOriginal") Then
                ' The flag is stored as 0 or 1, so CBool turns 1 into True.
                m_isOriginalTaxDocument = CBool(dsSource.Tables("Configuration").Rows(0).Item("IsOriginal"))
            End If

            SetSourceDataSetIsOriginalValue(True)

            If Not m_isOriginalTaxDocument Then
                For Each reportObject As CrystalDecisions.CrystalReports.Engine.ReportObject In crDoc.ReportDocument.ReportDefinition.ReportObjects
                    If TypeOf (reportObject) Is CrystalDecisions.CrystalReports.Engine.TextObject Then
                        Dim textObject As CrystalDecisions.CrystalReports.Engine.TextObject = CType(reportObject, CrystalDecisions.CrystalReports.Engine.TextObject)
                        If textObject.Text = Dictionary.GetResource("strRPTOriginal") Then
                            textObject.Text = Dictionary.GetResource("strCopy")
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
    End Sub

#End Region

    Private Sub PrintUserReportsDocument(ByVal filePath As String, ByVal printerPath As String, ByVal copiesNumber As Integer)
        Dim doc As New UserReportsDocument(filePath, m_config, m_dbApp)
        ' The email mode is passed as its numeric text.
        doc.Print(printerPath, copiesNumber, CStr(m_printAndSendEmail), Nothing)
        If Not doc Is Nothing Then doc.Dispose()
    End Sub

    ''' <summary>
    ''' Used by Preview(path, type), which has no printer table, email mode or filter setting to
    ''' pass.
    ''' </summary>
    Private Sub PreviewUserReportsDocument(ByVal filePath As String)
        Dim doc As New UserReportsDocument(filePath, m_config, m_dbApp)
        doc.Preview(Nothing, Nothing, Nothing)
        If Not doc Is Nothing Then doc.Dispose()

    End Sub

    Private Sub PrintPreviewUserReportsDocument(ByVal filePath As String, ByVal printTable As DataTable)
        Dim doc As New UserReportsDocument(filePath, m_config, m_dbApp)

        ' m_NoFilters comes from the Document row that Print is processing.
        doc.Preview(printTable, m_printAndSendEmail, m_NoFilters)
        If Not doc Is Nothing Then doc.Dispose()

    End Sub

#End Region

#Region " IDisposable Support "
    ''' <summary>
    ''' Set at the end of Dispose(Boolean) so repeated calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

End Class
