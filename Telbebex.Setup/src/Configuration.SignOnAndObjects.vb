' Part of the Configuration class. It holds typed settings accessors, each reading a stored value
' and falling back to a per-item default, and it builds the "Current" settings table in Load: one
' row per setting and one value column per level and per user, filled from the configuration
' table. Lock-date and week helpers turn the operations lock mode into a cutoff date. The print
' controller markup is parsed by hand for template names and copy counts. GetPrintAction combines
' the print settings with dialogs, and the object-ID methods store per-user object choices.
#Region " Imports "
Imports System.Globalization
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Controls.ErrorReport
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Data
Imports Telbebex.Resources.Dictionary
#End Region

Partial Public Class Configuration
#Region " Class Fields "

#End Region



#Region " Properties "

    Public Property ScannerPort As String
        Get
            ' The value is cached in m_ScannerPort. The first read takes the configHash entry if
            ' one exists, otherwise GetNode. Later reads return the cache until the setter
            ' replaces it.
            If m_ScannerPort Is Nothing Then
                m_ScannerPort = If(configHash.Contains(cfgItem.ScannerPort), configHash(cfgItem.ScannerPort), GetNode(cfgItem.ScannerPort))
            End If

            Return m_ScannerPort
        End Get
        Set(value As String)
            ' The cache is updated before SaveNode, so a read right after a set returns the new
            ' value even if saving fails.
            m_ScannerPort = value
            SaveNode(cfgItem.ScannerPort, m_ScannerPort)
        End Set
    End Property

    Public Property EmailSetup As EmailSettings
        Get
            ' The stored text is XML. It is deserialized once and then cached, so changing the
            ' returned object's members does not persist them; assign the property to save.
            If m_EmailSetup Is Nothing Then
                m_EmailSetup = XMLDeserialize(Of EmailSettings)(If(configHash.Contains(cfgItem.EmailSetup), configHash(cfgItem.EmailSetup), GetNode(cfgItem.EmailSetup)))
            End If
            Return m_EmailSetup
        End Get
        Set(value As EmailSettings)
            m_EmailSetup = value
            SaveNode(cfgItem.EmailSetup, XMLSerialize(m_EmailSetup))
        End Set
    End Property

    Public Property GroupPayment() As TGroupPayment
        Get
            ' Any failure while reading the stored value, such as a missing row or a failed
            ' conversion, yields the item's default instead of an exception.
            Try
                Return GetFromDataset(cfgItem.GroupPayment)
            Catch ex As Exception
                Return cfgItem.GroupPayment.Default
            End Try
        End Get
        Set(ByVal Value As TGroupPayment)
            ' The enum is stored as its integer text, e.g. a member with value 2 is saved as "2".
            SaveIntoDataset(cfgItem.GroupPayment, CInt(Value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the dataset wich contains all App configuration settings
    ''' </summary>
    ''' <value>DataSet</value>
    ''' <remarks></remarks>
    Property DataSetConfig() As DataSet
        Get
            ' Exposes the same dsConfig instance that Load rebuilds and DiscardChanges rolls back.
            Return dsConfig
        End Get
        Set(ByVal Value As DataSet)
            dsConfig = Value
        End Set
    End Property

    Property DefaultQtty() As Double
        Get
            Try
                Return GetFromDataset(cfgItem.DefaultQtty)
            Catch ex As Exception
                Return CDbl(cfgItem.DefaultQtty.Default)
            End Try
        End Get
        Set(ByVal Value As Double)
            SaveIntoDataset(cfgItem.DefaultQtty, Value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the GoodBarcode matching option
    ''' </summary>
    ''' <value>CheckMatching = Byte</value>
    ''' <remarks>4 values</remarks>
    Public Property GoodDuplicateBarcode() As CheckMatching
        Get
            ' Uses the same pattern as the other duplicate-check properties below: read the stored
            ' integer as a CheckMatching value, and return the item's default on any error. The
            ' setter writes the enum's integer value as text.
            Try
                Return GetFromDataset(cfgItem.GoodBarcodeDuplicate)
            Catch ex As Exception
                Return cfgItem.GoodBarcodeDuplicate.Default
            End Try
        End Get
        Set(ByVal Value As CheckMatching)
            SaveIntoDataset(cfgItem.GoodBarcodeDuplicate, CInt(Value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the GoodCatalog matching option
    ''' </summary>
    ''' <value>CheckMatching = Byte</value>
    ''' <remarks>4 values</remarks>
    Public Property GoodDuplicateCatalog() As CheckMatching
        Get
            Try
                Return GetFromDataset(cfgItem.GoodCatalogDuplicate)
            Catch ex As Exception
                Return cfgItem.GoodCatalogDuplicate.Default
            End Try
        End Get
        Set(ByVal Value As CheckMatching)
            SaveIntoDataset(cfgItem.GoodCatalogDuplicate, CInt(Value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the PartnerName matching option
    ''' </summary>
    ''' <value>CheckMatching = Byte</value>
    ''' <remarks>4 values</remarks>
    Public Property PartnerDuplicateName() As CheckMatching
        Get
            Try
                Return GetFromDataset(cfgItem.PartnerNameDuplicate)
            Catch ex As Exception
                Return cfgItem.PartnerNameDuplicate.Default
            End Try
        End Get
        Set(ByVal Value As CheckMatching)
            SaveIntoDataset(cfgItem.PartnerNameDuplicate, CInt(Value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the PartnerCode matching option
    ''' </summary>
    ''' <value>CheckMatching = Byte</value>
    ''' <remarks>4 values</remarks>
    Public Property PartnerDuplicateCode() As CheckMatching
        Get
            Try
                Return GetFromDataset(cfgItem.PartnerCodeDuplicate)
            Catch ex As Exception
                Return cfgItem.PartnerCodeDuplicate.Default
            End Try
        End Get
        Set(ByVal Value As CheckMatching)
            SaveIntoDataset(cfgItem.PartnerCodeDuplicate, CInt(Value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the PartnerTaxNo matching option
    ''' </summary>
    ''' <value>CheckMatching = Byte</value>
    ''' <remarks>4 values</remarks>
    Public Property PartnerDuplicateTaxNo() As CheckMatching
        Get
            Try
                Return GetFromDataset(cfgItem.PartnerTaxNoDuplicate)
            Catch ex As Exception
                Return cfgItem.PartnerTaxNoDuplicate.Default
            End Try
        End Get
        Set(ByVal Value As CheckMatching)
            SaveIntoDataset(cfgItem.PartnerTaxNoDuplicate, CInt(Value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the PartnerBulstat matching option
    ''' </summary>
    ''' <value>CheckMatching = Byte</value>
    ''' <remarks>4 values</remarks>
    Public Property PartnerDuplicateBulstat() As CheckMatching
        Get
            Try
                Return GetFromDataset(cfgItem.PartnerBulstatDuplicate)
            Catch ex As Exception
                Return cfgItem.PartnerBulstatDuplicate.Default
            End Try
        End Get
        Set(ByVal Value As CheckMatching)
            SaveIntoDataset(cfgItem.PartnerBulstatDuplicate, CInt(Value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the ObjectCode matching option
    ''' </summary>
    ''' <value>CheckMatching = Byte</value>
    ''' <remarks>4 values</remarks>
    Public Property ObjectDuplicateCode() As CheckMatching
        Get
            Try
                Return GetFromDataset(cfgItem.ObjectCodeDuplicate)
            Catch ex As Exception
                Return cfgItem.ObjectCodeDuplicate.Default
            End Try
        End Get
        Set(ByVal Value As CheckMatching)
            SaveIntoDataset(cfgItem.ObjectCodeDuplicate, CInt(Value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the UserName matching option
    ''' </summary>
    ''' <value>CheckMatching = Byte</value>
    ''' <remarks>4 values</remarks>
    Public Property UserDuplicateName() As CheckMatching
        Get
            Try
                Return GetFromDataset(cfgItem.UserNameDuplicate)
            Catch ex As Exception
                Return cfgItem.UserNameDuplicate.Default
            End Try
        End Get
        Set(ByVal Value As CheckMatching)
            SaveIntoDataset(cfgItem.UserNameDuplicate, CInt(Value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the UserCode matching option
    ''' </summary>
    ''' <value>CheckMatching = Byte</value>
    ''' <remarks>4 values</remarks>
    Public Property UserDuplicateCode() As CheckMatching
        Get
            Try
                Return GetFromDataset(cfgItem.UserCodeDuplicate)
            Catch ex As Exception
                Return cfgItem.UserCodeDuplicate.Default
            End Try
        End Get
        Set(ByVal Value As CheckMatching)
            SaveIntoDataset(cfgItem.UserCodeDuplicate, CInt(Value).ToString)
        End Set
    End Property

    Public Property IsAssistantForm() As Boolean
        Get
            ' The stored item is the negated flag. Storing Value = False writes CInt(Not False) =
            ' CInt(True) = "-1", and reading back gives Not CBool("-1") = False. Storing True
            ' writes "0", which reads back as True.
            Try
                Return Not CBool(GetFromDataset(cfgItem.IsNotAssistantForm))
            Catch ex As Exception
                Return Not CBool(cfgItem.IsNotAssistantForm.Default)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            SaveIntoDataset(cfgItem.IsNotAssistantForm, CInt(Not Value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' Gets OpearationsLockDate
    ''' </summary>
    ''' <value>Date</value>
    ''' <remarks>Default .Today</remarks>
    Public Function GetOperationsLockDate() As DateTime
        ' Returns the earliest date still open for operations, counting today as one of the days.
        ' For ThreeDays on a Wednesday the 10th, the result is Monday the 8th. An unknown mode
        ' returns Nothing, which for DateTime is DateTime.MinValue.
        Select Case OperationsLockMode
            Case EnumLockModes.CurrentDay
                Return Date.Now.Date
            Case EnumLockModes.Day
                Return Date.Now.Date.AddDays(-1)
            Case EnumLockModes.ThreeDays
                Return Date.Now.Date.AddDays(-2)
            Case EnumLockModes.FiveDays
                Return Date.Now.Date.AddDays(-4)
            Case EnumLockModes.SevenDays
                Return Date.Now.Date.AddDays(-6)
            Case EnumLockModes.TwoWeeks
                Return Date.Now.Date.AddDays(-14)
            Case EnumLockModes.CurrentWeek
                ' Week 1 is the week containing January 1 (CalendarWeekRule.FirstDay), with weeks
                ' starting on Monday. This matches how GetFirstDayOfAWeek counts weeks.
                Dim currentWeek As Integer = CultureInfo.CurrentCulture.Calendar.GetWeekOfYear(Date.Now, CalendarWeekRule.FirstDay, DayOfWeek.Monday)
                Return GetFirstDayOfAWeek(currentWeek, Date.Now.Year)
            Case EnumLockModes.Month
                Return New Date(Date.Now.Year, Date.Now.Month, 1)
            Case EnumLockModes.Year
                Return New Date(Date.Now.Year, 1, 1)
            Case Else
                Return Nothing
        End Select
    End Function

#End Region

    ''' <summary>
    ''' Returns the first day of a week from the past couple of weeks.
    ''' </summary>
    ''' <param name="workWeek">Weeknumber during the year, 1 = first week, ... 53 = 53th week possible if exists</param>
    ''' <param name="intYear">Year</param>
    ''' <param name="dayOffset">Optional DayOffset, Used when process the Firstday of a week that comes next year "week 53 + offset", defualt = 0.</param>
    ''' <remarks>used with GetWeekOfYear Function</remarks>
    Private Function GetFirstDayOfAWeek(ByVal workWeek As Integer, ByVal intYear As Integer, Optional ByVal dayOffset As Integer = 0) As DateTime
        ' Counts weeks from the Monday on or before January 1, so week n begins (n - 1) * 7 days
        ' after that Monday.
        Dim dtmStartDayOfYear As Date
        Dim dtmStartDayOfWeek As Date
        Dim dayOfWeekNumber As Integer
        'Sanity check
        If workWeek > 53 Or workWeek < 1 Then
            ' Out-of-range weeks and non-positive years return Nothing, i.e. DateTime.MinValue.
            Return Nothing
        End If
        If intYear <= 0 Then
            Return Nothing
        End If
        'Create 01/01/<year> date.
        dtmStartDayOfYear = New Date(intYear, 1, 1)
        ' Get the weekday of 01/01/<year> date.
        dayOfWeekNumber = Weekday(dtmStartDayOfYear, FirstDayOfWeek.Monday)

        ' Go back to first day of week 1
        dtmStartDayOfWeek = DateAdd("d", CDbl(((dayOfWeekNumber * -1) + 1)), "01/01/" & intYear)

        'take a look into "week 53" 
        If workWeek > 52 AndAlso dayOffset > 0 Then
            workWeek = 1
            dayOffset -= 1
            intYear += 1
        End If
        Return (dtmStartDayOfWeek.AddDays(((workWeek - 1) * 7) + dayOffset))
    End Function

    ''' <summary>
    ''' Gets excel document full path 
    ''' </summary>
    ''' <param name="OperationType">Operation Type</param>
    ''' <returns>Excel document path</returns>
    ''' <remarks></remarks>
    Public Function GetExcelDocument(ByVal OperationType As TOperType) As String
        Dim TemplateName As String
        Dim strXML As String
        Dim Index1, Index2 As Integer
        Try
            ' PrintController is markup in which each operation type has a section tagged with its
            ' integer code, and the template path sits inside that section's Value element.
            strXML = PrintController
            ' Adding 3 skips an opening tag such as "<5>". If the closing tag is absent, Index2 is
            ' -1 and the check below fails.
            Index1 = strXML.IndexOf("<" & CInt(OperationType).ToString & ">") + 3
            Index2 = strXML.IndexOf("</" & CInt(OperationType).ToString & ">")
            If Index1 <= Index2 Then
                strXML = strXML.Substring(Index1, Index2 - Index1)
            Else
                ' A single space, not an empty string, marks a missing section or template. The
                ' Catch returns the same value.
                Return " "
            End If
            ' "Value".Length + 2 is the length of "<Value>", so Index1 lands on the first
            ' character of the path.
            Index1 = strXML.IndexOf("<Value>") + "Value".Length + 2
            Index2 = strXML.IndexOf("</Value>")
            If Index1 <= Index2 Then
                strXML = strXML.Substring(Index1, Index2 - Index1)
            Else
                Return " "
            End If
            TemplateName = strXML
        Catch ex As Exception
            ShowError(ex, "Configuration.GetExcelDocument", "")
            Return " "
        End Try
        Return TemplateName
    End Function

    ''' <summary>
    ''' Gets the number of copies for chosen printer
    ''' </summary>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Function GetPrinterCopies(ByVal OperationType As TOperType, ByVal PrinterName As String) As Integer
        Dim Copies As Integer
        Dim Index2 As Integer
        Dim Index1 As Integer
        Dim PrinterDefs As String
        Try
            ' A blank controller is replaced with DefaultPrintController() and written back to the
            ' property, so later reads see the default markup.
            If PrintController.Trim = String.Empty Then
                PrintController = DefaultPrintController()
            End If
            PrinterDefs = PrintController
            Index1 = PrinterDefs.IndexOf("<" & CInt(OperationType).ToString & ">") + 3
            Index2 = PrinterDefs.IndexOf("</" & CInt(OperationType).ToString & ">")
            If Index1 <= Index2 Then
                PrinterDefs = PrinterDefs.Substring(Index1, Index2 - Index1)
            Else
                Return 0
            End If
            ' Inside the operation's section, each printer has its own element named after the
            ' printer, holding the copy count. PrinterName.Length + 2 skips the "<" and ">" around
            ' the name.
            Index1 = PrinterDefs.IndexOf("<" & PrinterName & ">") + PrinterName.Length + 2
            Index2 = PrinterDefs.IndexOf("</" & PrinterName & ">")
            If Index1 <= Index2 Then
                PrinterDefs = PrinterDefs.Substring(Index1, Index2 - Index1)
            Else
                Return 0
            End If
            ' The text is converted implicitly to Integer. Non-numeric content throws, which shows
            ' an error and returns 0.
            Copies = PrinterDefs
        Catch ex As Exception
            ShowError(ex, "Configuration.GetPrinterCopies", "")
            Return "0"
        End Try
        Return Copies
    End Function

    ''' <summary>
    ''' Decides whether a document is printed, previewed or not printed at all
    ''' </summary>
    Public Function GetPrintAction(ByVal IsOperation As Boolean, ByVal Caption As String, ByVal dbApp As Database, Optional ByVal isPrintAgain As Boolean = False) As PrintAction
        Dim dlgResult As MIMessageBox.DialogResult
        ' A reprint skips every prompt and only checks printer availability and the preview
        ' setting at the end.
        If Not isPrintAgain Then
            Select Case StandartPrint
                ' Always: operations may first ask whether to save. A No cancels. Otherwise
                ' control falls through to the printer check below.
                Case TStandartPrint.Always
                    If IsOperation Then
                        If WarningSaveChages Then
                            If MIMessageBox.Show(GetResource("strSaveOper"), Caption, MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Question, MessageBoxDefaultButtonEx.Button1) = MIMessageBox.DialogResult.No Then
                                Return PrintAction.Cancel
                            End If
                        End If
                    End If
                Case TStandartPrint.Ask
                    If PrintPreview Then
                        If IsOperation Then
                            If WarningSaveChages Then
                                If MIMessageBox.Show(GetResource("strSaveOper"), Caption, MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Question, MessageBoxDefaultButtonEx.Button1) = MIMessageBox.DialogResult.No Then
                                    Return PrintAction.Cancel
                                End If
                            End If
                            ' When "don't ask me again" is ticked, a Yes or No answer becomes the
                            ' permanent StandartPrint setting, and SaveChanges(dbApp) stores it in
                            ' this branch.
                            dlgResult = MIMessageBox.Show(GetResource("strAskPrint"), Caption, MIMessageBoxButtons.YesNoCheckBox, MIMessageBoxIcon.Print, MessageBoxDefaultButtonEx.Button1, GetResource("strDontAskMeAgain"), False)
                            If MIMessageBox.CheckBoxChecked Then
                                If dlgResult = MIMessageBox.DialogResult.Yes Then
                                    StandartPrint = TStandartPrint.Always
                                ElseIf dlgResult = MIMessageBox.DialogResult.No Then
                                    StandartPrint = TStandartPrint.Never
                                End If
                                SaveChanges(dbApp)
                            End If
                        Else
                            dlgResult = MIMessageBox.Show(GetResource("strAskPrint"), Caption, MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Print, MessageBoxDefaultButtonEx.Button1)
                        End If
                    Else
                        If IsOperation Then
                            ' Same remember-choice dialog as the preview branch, but without the
                            ' save confirmation and without calling SaveChanges here.
                            dlgResult = MIMessageBox.Show(GetResource("strAskPrint"), Caption, MIMessageBoxButtons.YesNoCheckBox, MIMessageBoxIcon.Print, MessageBoxDefaultButtonEx.Button1, GetResource("strDontAskMeAgain"), False)
                            If MIMessageBox.CheckBoxChecked Then
                                If dlgResult = MIMessageBox.DialogResult.Yes Then
                                    StandartPrint = TStandartPrint.Always
                                ElseIf dlgResult = MIMessageBox.DialogResult.No Then
                                    StandartPrint = TStandartPrint.Never
                                End If
                            End If
                        Else
                            dlgResult = MIMessageBox.Show(GetResource("strAskPrint"), Caption, MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Print, MessageBoxDefaultButtonEx.Button1)
                        End If
                    End If
                    ' No means do not print. Retry is treated as cancelling the whole action. Yes
                    ' falls through to the printer check.
                    Select Case dlgResult
                        Case MIMessageBox.DialogResult.No
                            Return PrintAction.None
                        Case MIMessageBox.DialogResult.Retry
                            Return PrintAction.Cancel
                    End Select
                ' Any other setting never prints. An operation may still ask to save, and a No
                ' there cancels.
                Case Else
                    If IsOperation Then
                        If WarningSaveChages Then
                            If MIMessageBox.Show(GetResource("strSaveOper"), Caption, MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Question, MessageBoxDefaultButtonEx.Button1) = MIMessageBox.DialogResult.No Then
                                Return PrintAction.Cancel
                            End If
                        End If
                    End If
                    Return PrintAction.None
            End Select
        End If
        ' Even after the user agrees to print, a missing printer turns the result into None.
        ' Otherwise the PrintPreview setting chooses between preview and direct printing.
        If Not IsPrinterAvailable() Then
            Return PrintAction.None
        ElseIf PrintPreview Then
            Return PrintAction.Preview
        Else
            Return PrintAction.Print
        End If
    End Function

    Public Function SignOn() As Boolean
        Dim result As Boolean = True
        ' Signing on succeeds only when the stored state is "OFF" and the "ON" value is saved.
        If SignOnOff <> "OFF" Then result = False
        ' VB's And does not short-circuit, so SaveNode writes "ON" even when result is already
        ' False. The method still returns False in that case.
        If result And SaveNode(cfgItem.SignOnOff, "ON") Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub SignOff()
        ' Resetting the state to "OFF" lets the next SignOn succeed.
        SignOnOff = "OFF"
    End Sub

    ''' <summary>
    ''' Loads the configuration of the program and of all users from the database
    ''' </summary>
    Public Sub Load(ByVal db As Database)
        Dim lastColumn As Integer
        Dim reader As IDataReader
        Dim dsValues As DataSet
        Dim userID As Integer
        Dim foundIndex As Integer
        Dim strSQL As String = "SELECT ID FROM users ORDER BY ID"
        dsValues = New DataSet
        userID = 0
        ' A new hashtable is created on every load, so values placed in it earlier are dropped
        ' before the settings are rebuilt.
        configHash = New Hashtable
        LoadAppConfig()
        reader = Nothing
        lastColumn = dsConfig.Tables("Current").Columns.Count - 1
        Dim item As ConfigurationItem
        ' Removes every column after the first three, walking backward so removals do not shift
        ' the indexes still to be visited. This drops user columns left over from an earlier load.
        For colIndex As Integer = lastColumn To 0 Step -1
            If colIndex > 2 Then dsConfig.Tables("Current").Columns.RemoveAt(colIndex)
        Next
        CheckSpecials(db)
        ' Column 3 and column 4 are the two fixed levels, built from the pseudo-IDs -2 and -1.
        ' Each user ID from the users table then adds a column, in ascending ID order.
        AddColumn(GetColumnName(-2))
        AddColumn(GetColumnName(-1))
        Try
            reader = db.ExecuteReader(strSQL)
            While reader.Read
                AddColumn(GetColumnName(CInt(reader(0).ToString)))
            End While
        Catch ex As Exception
            ShowError(ex, "Configuration.Load", "")
        Finally
            ' The reader is closed even when reading fails. In that case some or all user columns
            ' are missing, but loading continues.
            If Not reader Is Nothing AndAlso Not reader.IsClosed Then
                reader.Close()
                reader.Dispose()
            End If
        End Try
        Try
            dsValues = db.ExecuteDataset("SELECT UserID, [Key], [Value] FROM configuration ORDER BY UserID, [Key]")
            ' The sort order matches the key array passed to Find below: UserID first, then Key.
            dsValues.Tables(0).DefaultView.Sort = "UserID,Key"
            For Each row As DataRow In dsConfig.Tables("Current").Rows
                item.Index = CStr(row("Index"))
                item.Default = CStr(row("Default"))
                item.Level = CType(row("Level"), TConfigurationLevel)
                ' The Program value comes from GetNode, and the Database value starts as a copy of
                ' it. The stored rows below can then override the columns from index 4 onward.
                row("Program") = GetNode(item)
                row("Database") = row("Program")
                For columnIndex As Integer = 4 To dsConfig.Tables("Current").Columns.Count - 1
                    userID = -1
                    If columnIndex > 4 Then
                        ' User column names carry a five-character prefix followed by the user ID,
                        ' and Substring(5) reads that ID back out.
                        userID = CInt(dsConfig.Tables("Current").Columns(columnIndex).ColumnName.Substring(5))
                        ' A user column starts from the Database value. Because columns are
                        ' visited in ascending order, that value already includes any override
                        ' stored under UserID -1.
                        row(columnIndex) = row("Database")
                    End If
                    ' Looks up the row for this user and this setting key. Find returns -1 when no
                    ' row exists, and the inherited value is then kept.
                    foundIndex = dsValues.Tables(0).DefaultView.Find(New Object() {userID, CFGKeyName & row("Index")})
                    If foundIndex >= 0 Then row(columnIndex) = dsValues.Tables(0).DefaultView(foundIndex)(2)
                Next
            Next
            If Not dsValues Is Nothing Then dsValues.Dispose()
        Catch ex As Exception
            If Not dsValues Is Nothing Then dsValues.Dispose()
            ShowError(ex, "Configuration.Load", "")
        End Try
        ' Accepting here makes the loaded values the baseline, so HasChanges reports only edits
        ' made after Load and RejectChanges returns to this state.
        dsConfig.Tables("Current").AcceptChanges()
        dsConfig.Tables("Current").DefaultView.Sort = "Index"
        ' Serialization and element-state storage are pointed at per-user, per-database locations
        ' after the settings are loaded, and Serialization is among the loaded values.
        Telbebex.Common.Serialization.SerializationFolder = GetApplicationDataPath()
        Telbebex.Common.Serialization.SerializationIndex = ActiveUserID
        Telbebex.Common.Serialization.DatabaseName = GetDatabaseNameOnly()
        Telbebex.Common.Serialization.IsSerializationEnabled = Serialization
        ElementStatePersistency.FolderIndex = ActiveUserID.ToString
    End Sub

    Private Function GetDatabaseNameOnly() As String
        ' For Access the database is a file, so its name is the file name without extension, e.g.
        ' "shop.mdb" gives "shop". Other types use DatabaseName as stored.
        If DatabaseType = TDBAccessType.Access Then
            Return IO.Path.GetFileNameWithoutExtension(DatabasePath)
        Else
            Return DatabaseName
        End If
    End Function

    Public Sub DiscardChanges()
        ' Reverts dsConfig to the state accepted at the end of Load.
        If dsConfig.HasChanges Then dsConfig.RejectChanges()
    End Sub

    Public Function GetObjectID(Optional ByRef DatabaseApplication As Database = Nothing, Optional ByVal isWorkStationLocked As Boolean = False) As Integer
        ' A workstation-locked object takes precedence when its ID is positive. Otherwise the
        ' active user's object setting is used.
        If isWorkStationLocked Then
            Dim lockedObjectID As Integer = GetWorkStationLockedObjectID(DatabaseApplication)
            Return If(lockedObjectID > 0, lockedObjectID, GetObjectInner(ActiveUserID, cfgItem.UsersByObjects))
        Else
            Return GetObjectInner(ActiveUserID, cfgItem.UsersByObjects)
        End If
    End Function

    Public Function SetObjectID(ByVal ObjectId As Integer) As Boolean
        ' The overloads without UserID act on ActiveUserID. The UserID overloads read or write any
        ' user's entry.
        Return SetObjectInner(ActiveUserID, ObjectId, cfgItem.UsersByObjects)
    End Function

    Public Function GetObjectID(ByVal UserID As Integer) As Integer
        Return GetObjectInner(UserID, cfgItem.UsersByObjects)
    End Function

    Public Function SetObjectID(ByVal UserID As Integer, ByVal ObjectId As Integer) As Boolean
        Return SetObjectInner(UserID, ObjectId, cfgItem.UsersByObjects)
    End Function

    Public Function GetObjectRegID() As Integer
        ' Same pattern as the object ID methods above, but using the separate UsersByRegObjects
        ' setting.
        Return GetObjectInner(ActiveUserID, cfgItem.UsersByRegObjects)
    End Function

    Public Function SetObjectregID(ByVal ObjectId As Integer) As Boolean
        Return SetObjectInner(ActiveUserID, ObjectId, cfgItem.UsersByRegObjects)
    End Function

    Public Function GetObjectRegID(ByVal UserID As Integer) As Integer
        Return GetObjectInner(UserID, cfgItem.UsersByRegObjects)
    End Function

    Public Function SetObjectregID(ByVal UserID As Integer, ByVal ObjectId As Integer) As Boolean
        Return SetObjectInner(UserID, ObjectId, cfgItem.UsersByRegObjects)
    End Function

End Class
