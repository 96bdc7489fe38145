' Keeps settings in two stores and moves values between them. One store is the XML application
' config file, read and written through the configHash cache. The other is the database
' configuration table, mirrored in memory by the DataTable "Current", which has Database, Program
' and per-user columns. LoadAppConfig fills the cache from the file, GetNode reads through the
' cache and falls back to the file (adding a missing key with its default), and SaveNode writes to
' both the cache and the file. SaveKey upserts database rows, which Conversion and CheckSpecials
' use to migrate and seed global rows under UserID -1. Language marker files next to fileStartUp
' set Language and Country.
Imports System.Xml
Imports System.IO
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common
Imports Telbebex.Controls
Imports System.Reflection

Partial Public Class Configuration

#Region "Properties"

#Region "configHash Collection"
    'Collection with key-value. By Item as key and sensitive information as value. (no NULL)
#End Region

#End Region

#Region "From here now come the properties, which maps once registry keys"

    ''' <summary>
    ''' Return value of 1 means success and following conversions should be completed
    ''' Return value 0 means failure and no further conversions should take place
    ''' </summary>
    ''' <param name="CurrentVersion">The version whose settings are converted</param>
    Public Function Conversion(ByVal db As Data.Database, ByVal CurrentVersion As String) As Boolean
        ' Only "3.01" and "3.06" are handled. Any other version falls out of the Select without a
        ' Return, so the function yields the Boolean default False and the caller's chain of
        ' conversions stops.
        Select Case CurrentVersion
            Case "3.01"
                ' Starts as the no-lots method. It changes only when the lots flag is set and the
                ' price-method value is 0 to 3; any other value keeps NoLotsAveragePrice.
                Dim wm As TWorkMethod = TWorkMethod.NoLotsAveragePrice
                Dim wmLot As Configuration.ConfigurationItem
                Dim wmPrice As Configuration.ConfigurationItem
                ' Builds the old keys 23 (lots on/off) and 28 (lots method) by hand, with the bare
                ' numeric index. GetNode adds the CFGKeyName prefix itself because their level is
                ' not Program.
                wmLot.Index = CStr(23)
                wmLot.Default = "0"
                wmLot.Level = TConfigurationLevel.Database

                wmPrice.Index = CStr(28)
                wmPrice.Default = "0"
                wmPrice.Level = TConfigurationLevel.Database
                ' The string from GetNode converts to Boolean, so "0" means no lots and a nonzero
                ' numeric string means lots. Example: key 23 = "1" and key 28 = "2" give
                ' LotsChoise.
                If GetNode(wmLot) Then
                    Select Case CInt(GetNode(wmPrice))
                        Case 0
                            wm = TWorkMethod.LotsFIFO
                        Case 1
                            wm = TWorkMethod.LotsLIFO
                        Case 2
                            wm = TWorkMethod.LotsChoise
                        Case 3
                            wm = TWorkMethod.LotsFEFO
                    End Select
                End If
                ' Stores the merged method under the new WorkMethod item in the XML file, as its
                ' numeric enum value. A failed write aborts the conversion.
                If Not SaveNode(cfgItem.WorkMethod, CInt(wm).ToString) Then Return False

                ' Repeats the same mapping from the database's global rows. If no configkey23 row
                ' exists, wm keeps the value derived from the XML file, and that value is written
                ' to the database below.
                If CInt(db.ExecuteScalar("SELECT COUNT(1) FROM configuration WHERE [Key]='configkey23' AND UserID=-1")) > 0 Then
                    wm = TWorkMethod.NoLotsAveragePrice
                    ' The stored value is converted implicitly to Boolean, as in the XML branch.
                    ' The nested query then reads configkey28 for the method.
                    If db.ExecuteScalar("SELECT [Value] FROM configuration WHERE [Key]='configkey23' AND UserID=-1") Then
                        'work with lots
                        Select Case CInt(db.ExecuteScalar("SELECT [Value] FROM configuration WHERE [Key]='configkey28' AND UserID=-1"))
                            Case 0
                                wm = TWorkMethod.LotsFIFO
                            Case 1
                                wm = TWorkMethod.LotsLIFO
                            Case 2
                                wm = TWorkMethod.LotsChoise
                            Case 3
                                wm = TWorkMethod.LotsFEFO
                        End Select
                    End If
                End If
                ' 23 - StockType
                If SaveKey(db, -1, "configkey23", wm) < 1 Then Return False

                ' Derives configkey56 from configkey40. A stored -1 in configkey40 gives 0, and
                ' any other value gives -1. Example: configkey40 = "-1" leads to SaveKey(db, -1,
                ' "configkey56", 0).
                Dim i As Integer = -1
                If CInt(db.ExecuteScalar("SELECT [Value] FROM configuration WHERE [Key]='configkey40' AND UserID=-1")) = -1 Then i = 0


                '56 - Goods catalog at autoproduce document ==> id = 0
                If SaveKey(db, -1, "configkey56", i) < 1 Then Return False

                Return True
            ' Converts the old on/off print setting (key 7) to the TPrintReceiptSource enum: False
            ' maps to None and True maps to FPServerOld.
            Case "3.06"
                ' 7 - FPPrintSource
                Dim printSource As TPrintReceiptSource
                Dim fpItem As Configuration.ConfigurationItem

                fpItem.Index = CStr(7)
                fpItem.Default = "0"
                fpItem.Level = TConfigurationLevel.User

                ' Key 7 is a User-level item, so GetNode looks it up as the prefixed key in the
                ' XML file and returns "0" if it is missing.
                Select Case CBool(GetNode(fpItem))
                    Case False
                        printSource = TPrintReceiptSource.None
                    Case True
                        printSource = TPrintReceiptSource.FPServerOld
                End Select
                If Not SaveNode(cfgItem.FPPrintSource, CInt(printSource).ToString) Then Return False

                ' Converts every user's configkey7 row, including the global -1 row, writing each
                ' converted value back to the same UserID. The first failed write stops the loop
                ' and returns False.
                For Each r As DataRow In db.ExecuteDataset("SELECT UserID, [Value] FROM configuration WHERE [Key] = 'configkey7'").Tables(0).Rows
                    ' When the value is neither convertible to False nor True, printSource keeps
                    ' the previous row's value.
                    If Not CBool(r("Value")) Then
                        printSource = TPrintReceiptSource.None
                    ElseIf r("Value") Then
                        printSource = TPrintReceiptSource.FPServerOld
                    End If

                    If SaveKey(db, r("UserID"), "configkey7", printSource) < 1 Then Return False
                Next
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Seeds global rows (UserID -1) for seven settings that must exist in the database. A row is
    ''' inserted only when its key is absent, and existing rows are never overwritten. Values come
    ''' from the XML config through GetNode, except for DocsByObjects, which uses its built-in
    ''' default. SaveKey results are not checked.
    ''' </summary>
    Private Sub CheckSpecials(ByVal db As Data.Database)
        Dim item As String = String.Empty
        Dim i As Integer = 0
        ' Database keys are CFGKeyName followed by the item's index, which is the same form
        ' LoadAppConfig and GetNode use for non-Program items.
        item = CStr(CFGKeyName & cfgItem.AutoProduce.Index)
        i = db.ExecuteScalar("SELECT COUNT(1) FROM configuration WHERE [Key]=? AND UserID=?", item, -1)
        If i <= 0 Then SaveKey(db, -1, item, GetNode(cfgItem.AutoProduce))

        item = CStr(CFGKeyName & cfgItem.NegativeQtty.Index)
        i = db.ExecuteScalar("SELECT COUNT(1) FROM configuration WHERE [Key]=? AND UserID=?", item, -1)
        If i <= 0 Then SaveKey(db, -1, item, GetNode(cfgItem.NegativeQtty))

        item = CStr(CFGKeyName & cfgItem.VATPrice.Index)
        i = db.ExecuteScalar("SELECT COUNT(1) FROM configuration WHERE [Key]=? AND UserID=?", item, -1)
        ' VATPrice gets "-1" when both Language and Country are Russian. That pair is set only by
        ' the ".ru" marker in SetStartUpLanguage; every other case takes the XML value.
        If i <= 0 Then
            ' Key no. 8 in database is the one i have to check if is present. If not i have to check what program is
            ' the one that creates the new database and save the right value to it.

            If Language = TLanguage.Russian And Country = TCountry.Russia Then 'This is the Russian version
                SaveKey(db, -1, item, CStr(-1))
            Else
                SaveKey(db, -1, item, GetNode(cfgItem.VATPrice))
            End If
        End If

        item = CStr(CFGKeyName & cfgItem.WorkMethod.Index)
        i = db.ExecuteScalar("SELECT COUNT(1) FROM configuration WHERE [Key]=? AND UserID=?", item, -1)
        If i <= 0 Then SaveKey(db, -1, item, GetNode(cfgItem.WorkMethod))

        item = CStr(CFGKeyName & cfgItem.VATPercent.Index)
        i = db.ExecuteScalar("SELECT COUNT(1) FROM configuration WHERE [Key]=? AND UserID=?", item, -1)
        If i <= 0 Then SaveKey(db, -1, item, GetNode(cfgItem.VATPercent))

        item = CStr(CFGKeyName & cfgItem.DocsByObjects.Index)
        i = db.ExecuteScalar("SELECT COUNT(1) FROM configuration WHERE [Key]=? AND UserID=?", item, -1)
        If i <= 0 Then SaveKey(db, -1, item, cfgItem.DocsByObjects.Default)

        item = CStr(CFGKeyName & cfgItem.VATRegistration.Index)
        i = db.ExecuteScalar("SELECT COUNT(1) FROM configuration WHERE [Key]=? AND UserID=?", item, -1)
        If i <= 0 Then SaveKey(db, -1, item, GetNode(cfgItem.VATRegistration))

    End Sub
    ''' <summary>
    ''' Add new user in the config table adding a new column to it and cloning all the default values
    ''' </summary>
    Public Sub AddUser(ByVal UserID As Integer)
        ' AddColumn drops any existing column of that name first, so re-adding a user discards
        ' what that column held before the values are cloned from the -1 column.
        AddColumn(GetColumnName(UserID))
        Clone(-1, UserID)
        ' Commits the new column values so they are not left as pending changes in the table.
        dsConfig.Tables("Current").AcceptChanges()
    End Sub

    ''' <summary>
    ''' Remove a column from Configuration table. A result of removing a user
    ''' </summary>
    Public Sub DeleteUser(ByVal UserID As Integer)
        ' DataColumnCollection.Remove throws if the user has no column, so callers must only pass
        ' users that were added.
        dsConfig.Tables("Current").Columns.Remove(GetColumnName(UserID))
        dsConfig.Tables("Current").AcceptChanges()
    End Sub

    ''' <summary>
    ''' Writes to the application log only when MustLogAdvancedData is set; otherwise the message is
    ''' dropped.
    ''' </summary>
    Public Sub LogAdvancedData(ByVal db As Data.Database, ByVal message As String)
        If MustLogAdvancedData = True Then
            db.ApplicationLog(message, ActiveUserID)
        End If
    End Sub

    ''' <summary>
    ''' Returns the cached database GUID, creating one on first use. On any error it returns an
    ''' empty string and leaves the cache unchanged, so the next call tries again.
    ''' </summary>
    Public Function GetDatabaseGUID(ByVal db As Data.Database) As String

        Dim s As String = DatabaseGUID
        Try
            ' "0" and empty both mean not yet assigned.
            If s = "0" Or String.IsNullOrEmpty(s) Then
                s = Guid.NewGuid().ToString()
                Dim sql As String
                sql = "  INSERT INTO configuration ([Key], [Value], UserID) VALUES (?, ?, ?)"
                ' The insert result is not checked. The value is then read back from the table, so
                ' the returned GUID is whatever configkey73 holds for UserID -1, which may differ
                ' from the one just generated.
                Dim insertResult As Integer = db.ExecuteNonQuery(sql, "configkey73", s, -1)

                s = db.ExecuteScalar("SELECT TOP 1 [value] FROM configuration WHERE UserID = -1 AND [key]='configkey73'")

                DatabaseGUID = s
            End If

            Return s
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function


#End Region

#Region "Minimaze Window to last Screen Id"

    Public Sub SetWorkStationLockedObjectID(ByVal objectID As Integer)
        SaveNode(cfgItem.WorkStationLockedObjectID, CStr(objectID))
    End Sub

    ''' <summary>
    ''' Returns the object this workstation is locked to, or 0. A stored ID that no longer matches a
    ''' row in objects is reset to 0 in the XML file, so the stale ID is not returned again.
    ''' </summary>
    Public Function GetWorkStationLockedObjectID(ByRef dbApplication As Data.Database) As Integer
        Try
            Dim locked As Integer = CInt(GetNode(cfgItem.WorkStationLockedObjectID))
            If locked <> 0 AndAlso dbApplication.ExecuteScalar("SELECT TOP 1 ID FROM objects WHERE ID = ?", locked) Is Nothing Then
                SetWorkStationLockedObjectID(0)
                Return 0
            End If
            Return locked
        Catch ex As Exception
            ' Conversion or lookup failures fall back to the item's default without touching the
            ' stored value.
            Return CInt(cfgItem.WorkStationLockedObjectID.Default)
        End Try

    End Function

#End Region


#Region "Dataset Methods"
#Region "Row Methods"
    ''' <summary>
    ''' Adds new row in datatable (after adding a new configurationItem)
    ''' </summary>
    Private Sub AddRow(ByVal Item As ConfigurationItem)
        ' Adds an empty row and fills it through Rows.Count - 1, which relies on Rows.Add
        ' appending at the end. Item.Index must be numeric because it is stored with CInt.
        dsConfig.Tables("Current").Rows.Add(dsConfig.Tables("Current").NewRow)
        dsConfig.Tables("Current").Rows(dsConfig.Tables("Current").Rows.Count - 1).Item("Index") = CInt(Item.Index)
        dsConfig.Tables("Current").Rows(dsConfig.Tables("Current").Rows.Count - 1).Item("Level") = CInt(Item.Level)
        dsConfig.Tables("Current").Rows(dsConfig.Tables("Current").Rows.Count - 1).Item("Default") = Item.Default
    End Sub
#End Region

    Private Sub AddColumn(ByVal ColumnName As String)
        'Check for column existance and remove it
        If dsConfig.Tables("Current").Columns.IndexOf(ColumnName) > -1 Then dsConfig.Tables("Current").Columns.Remove(ColumnName)
        ' The type and DefaultValue are set after Add. Rows already in the table hold DBNull in
        ' the new column until Clone or a save fills them, and the empty-string default applies
        ' only to rows added later.
        dsConfig.Tables("Current").Columns.Add(ColumnName)
        CType(dsConfig.Tables("Current").Columns(ColumnName), DataColumn).DataType = System.Type.GetType("System.String")
        CType(dsConfig.Tables("Current").Columns(ColumnName), DataColumn).DefaultValue = String.Empty
    End Sub

#End Region

#Region "Standard Methods"

    ''' <summary>
    ''' Loads user configuration from Application configuration file into memory
    ''' </summary>
    Public Sub LoadAppConfig()
        ' Every exception, including a missing file or a duplicate key, is swallowed silently, so
        ' a failed load leaves configHash as it was.
        Try
            Dim xd As XmlDocument = New XmlDocument
            ' Stops the XML loader from resolving external DTDs or entities referenced by the
            ' file.
            xd.XmlResolver = Nothing
            Dim typ As Type = cfgItem.GetType
            Dim cfgKey As Dictionary(Of String, ConfigurationItem) = New Dictionary(Of String, ConfigurationItem)
            Dim fld As ConfigurationItem
            ' Walks the public fields of cfgItem by reflection. Each field must be a
            ' ConfigurationItem, and each prefixed index must be unique, or the loop throws and
            ' the load ends.
            For Each field As FieldInfo In typ.GetFields()
                fld = DirectCast(field.GetValue(cfgItem), ConfigurationItem)
                ' Program-level keys are stored in the file without the prefix. All other keys are
                ' prefixed, matching what GetNode and SaveNode look up.
                If fld.Level <> TConfigurationLevel.Program Then
                    fld.Index = CFGKeyName & fld.Index
                End If
                cfgKey.Add(fld.Index, fld)
            Next
            xd.Load(ConfigFileName)

            ' Re-parses the loaded document from its InnerXml with a forward-only reader, visiting
            ' every <add> element wherever it sits in the file.
            Dim readXML As System.Xml.XmlReader = Xml.XmlReader.Create(New IO.StringReader(xd.InnerXml))
            Dim key As String
            Dim Value As String
            Dim passwordValue As String

            Using (readXML)
                Do While (readXML.Read())
                    If readXml.NodeType = XmlNodeType.Element AndAlso readXml.LocalName = "add" Then
                        key = readXml.GetAttribute("key")
                        Value = readXml.GetAttribute("value")

                        If cfgKey.ContainsKey(key) Then

                            passwordValue = Value

                            ' Program-level values are stored encrypted. If decryption reports
                            ' "Bad Data", the cache receives the encrypted default instead of a
                            ' plain value.
                            If cfgKey.Item(key).Level = TConfigurationLevel.Program Then
                                passwordValue = Crypto.DecryptText(Value)
                                If passwordValue = "Bad Data" Then
                                    passwordValue = Crypto.EncryptText(cfgKey.Item(key).Default)
                                End If
                            End If
                            ' The first value seen for a key wins. Entries already in the cache,
                            ' and later duplicates in the file, are not overwritten.
                            If configHash.Contains(cfgKey.Item(key)) = False Then configHash.Add(cfgKey.Item(key), passwordValue)
                        End If

                    End If
                Loop
            End Using
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Reads one setting, preferring the cache. On a cache miss it reads the file, and if the key
    ''' is absent it writes the default into the file before caching and returning it. Errors are
    ''' reported and yield the default, which is also cached.
    ''' </summary>
    Private Function GetNode(ByVal Item As ConfigurationItem) As String
        Dim n As String = Item.Index
        Dim Value As String = String.Empty
        ' The prefix is applied before the cache lookup because cache keys carry the prefixed
        ' index. The local n still holds the bare index.
        If Item.Level <> TConfigurationLevel.Program Then Item.Index = CFGKeyName & n
        If configHash.Contains(Item) Then
            Return configHash.Item(Item).ToString()
        Else
            If Item.Level <> TConfigurationLevel.Program Then n = CFGKeyName & n
            Try
                Dim xd As XmlDocument = New XmlDocument
                xd.XmlResolver = Nothing
                xd.Load(ConfigFileName)
                ' The key is inserted into the XPath literal, and only an <add> directly under
                ' /configuration/appSettings is matched.
                Dim xe As XmlElement = CType(xd.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key='" & n & "']"), XmlElement)

                If Not xe Is Nothing Then
                    Value = xe.Attributes.GetNamedItem("value").Value
                    If Item.Level = TConfigurationLevel.Program Then
                        Value = Crypto.DecryptText(Value)
                        ' An undecryptable Program value is replaced in the file and the cache by
                        ' its default, through SaveNode, which encrypts it again.
                        If Value = "Bad Data" Then
                            SaveNode(Item, Item.Default)
                            Value = Item.Default
                        End If
                    End If
                Else
                    ' A missing key is created with the default, encrypted for Program level. The
                    ' appSettings element is created when the file lacks it, and then the file is
                    ' saved.
                    xe = xd.CreateElement("add")
                    xe.SetAttribute("key", n)
                    If Item.Level = TConfigurationLevel.Program Then xe.SetAttribute("value", Crypto.EncryptText(Item.Default)) Else xe.SetAttribute("value", Item.Default)

                    Dim xn As XmlNode
                    xn = xd.DocumentElement.SelectSingleNode("/configuration/appSettings")
                    If Not xn Is Nothing Then
                        xn.AppendChild(xe)
                    Else
                        xn = xd.DocumentElement.SelectSingleNode("/configuration")
                        xn.AppendChild(xd.CreateElement("appSettings"))
                        xn = xd.DocumentElement.SelectSingleNode("/configuration/appSettings")
                        xn.AppendChild(xe)
                    End If
                    xd.Save(ConfigFileName)
                    Value = Item.Default
                End If
            Catch ex As Exception
                ErrorReport.ShowError(ex, "Configuration.GetNode", "")
                Value = Item.Default
            End Try
            ' Caches whatever was resolved, including a default chosen after an error, so later
            ' reads do not touch the file again.
            If configHash.Contains(Item) = False Then configHash.Add(Item, Value)
            Return Value
        End If

    End Function

    ''' <summary>
    ''' Writes a value to the cache and to the XML file, creating the &lt;add&gt; element and the
    ''' appSettings element when they are missing. Returns False after reporting an error.
    ''' </summary>
    Private Function SaveNode(ByVal Item As ConfigurationItem, ByVal Value As String) As Boolean
        If Item.Level <> TConfigurationLevel.Program Then Item.Index = CFGKeyName & Item.Index
        Dim n As String = Item.Index
        Try

            ' The cache holds the plain value and is updated before the file is loaded. If the
            ' file write fails, the in-memory value has still changed while the method returns
            ' False.
            If configHash.Contains(Item) Then
                configHash.Item(Item) = Value
            Else
                configHash.Add(Item, Value)
            End If

            ' Only the file copy of a Program-level value is encrypted.
            If Item.Level = TConfigurationLevel.Program Then
                Value = Crypto.EncryptText(Value)
            End If
            Dim xd As XmlDocument = New XmlDocument
            xd.XmlResolver = Nothing
            xd.Load(ConfigFileName)
            Dim xe As XmlElement = CType(xd.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key='" & n & "']"), XmlElement)

            If Not xe Is Nothing Then
                xe.Attributes.GetNamedItem("value").Value = Value
            Else
                xe = xd.CreateElement("add")
                xe.SetAttribute("key", n)
                xe.SetAttribute("value", Value)

                Dim xn As XmlNode
                xn = xd.DocumentElement.SelectSingleNode("/configuration/appSettings")
                If Not xn Is Nothing Then
                    xn.AppendChild(xe)
                Else
                    xn = xd.DocumentElement.SelectSingleNode("/configuration")
                    xn.AppendChild(xd.CreateElement("appSettings"))
                    xn = xd.DocumentElement.SelectSingleNode("/configuration/appSettings")
                    xn.AppendChild(xe)
                End If
            End If

            xd.Save(ConfigFileName)
            Return True
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Configuration.SaveNode", "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Creates Application Configuration file
    ''' </summary>
    Private Sub CreateAppConfig()

        ' Creates or overwrites the config file with an empty /configuration/appSettings skeleton,
        ' which is the path GetNode and SaveNode search and extend.
        Dim enc As System.Text.Encoding
        Dim xtw As Xml.XmlTextWriter

        ' UTF8Encoding built with no arguments writes no byte-order mark.
        enc = New System.Text.UTF8Encoding
        xtw = New Xml.XmlTextWriter(ConfigFileName, enc)
        xtw.Formatting = System.Xml.Formatting.Indented

        xtw.WriteStartDocument(False)
        xtw.WriteStartElement("configuration")
        xtw.WriteStartElement("appSettings")
        xtw.WriteEndElement()
        xtw.WriteEndElement()
        xtw.Flush()
        xtw.Close()

    End Sub

    'onec-per-program sub
    Private Sub DeleteStartUpFile()
        ' Deletes each language marker file in turn. The first failure stops the remaining
        ' deletions and is reported.
        Try
            If System.IO.File.Exists(fileStartUp & ".en") Then
                System.IO.File.Delete(fileStartUp & ".en")
            End If
            If System.IO.File.Exists(fileStartUp & ".de") Then
                System.IO.File.Delete(fileStartUp & ".de")
            End If
            If System.IO.File.Exists(fileStartUp & ".ru") Then
                System.IO.File.Delete(fileStartUp & ".ru")
            End If
            If System.IO.File.Exists(fileStartUp & ".tr") Then
                System.IO.File.Delete(fileStartUp & ".tr")
            End If
            If System.IO.File.Exists(fileStartUp & ".sq") Then
                System.IO.File.Delete(fileStartUp & ".sq")
            End If
            If System.IO.File.Exists(fileStartUp & ".sr") Then
                System.IO.File.Delete(fileStartUp & ".sr")
            End If
            If System.IO.File.Exists(fileStartUp & ".ro") Then
                System.IO.File.Delete(fileStartUp & ".ro")
            End If
            If System.IO.File.Exists(fileStartUp & ".el") Then
                System.IO.File.Delete(fileStartUp & ".el")
            End If

        Catch ex As Exception
            ErrorReport.ShowError(ex, "Configuration.DeleteStartUpFile", "")
        End Try
    End Sub
#End Region

#Region "Define the startup aplication language"

    'onec-per-program sub
    Private Sub SetStartUpLanguage()
        ' Checks the marker files in a fixed order and the first one found decides the language.
        ' Only ".en" and ".ru" also set Country. With no marker, Language is left as it was; an
        ' exception sets Bulgarian.
        Try
            If System.IO.File.Exists(fileStartUp & ".en") Then
                Language = TLanguage.English
                Country = TCountry.UnitedKingdom
                Exit Sub
            ElseIf System.IO.File.Exists(fileStartUp & ".de") Then
                Language = TLanguage.German
                Exit Sub
            ElseIf System.IO.File.Exists(fileStartUp & ".ru") Then
                Language = TLanguage.Russian
                Country = TCountry.Russia
                Exit Sub
            ElseIf System.IO.File.Exists(fileStartUp & ".tr") Then
                Language = TLanguage.Turkish
                Exit Sub
            ElseIf System.IO.File.Exists(fileStartUp & ".sq") Then
                Language = TLanguage.Albanian
                Exit Sub
            ElseIf System.IO.File.Exists(fileStartUp & ".sr") Then
                Language = TLanguage.Serbian
                Exit Sub
            ElseIf System.IO.File.Exists(fileStartUp & ".ro") Then
                Language = TLanguage.Romanian
                Exit Sub
            ElseIf System.IO.File.Exists(fileStartUp & ".el") Then
                Language = TLanguage.Greek
                Exit Sub
            End If

        Catch ex As Exception
            ErrorReport.ShowError(ex, "Configuration.SetStartUpLanguage", "")
            Language = TLanguage.Bulgarian
        End Try
    End Sub
#End Region

#Region "Dataset Save and Get Methods"

    ''' <summary>
    ''' Writes a value into the "Current" table. Program-level items are skipped. Database-level
    ''' items go to the "Program" column for UserID -2 and to "Database" otherwise, and User-level
    ''' items go to the user's own column.
    ''' </summary>
    Private Sub SaveIntoDataSetInner(ByVal Item As ConfigurationItem, ByVal Value As String, ByVal UserID As Integer)
        Dim columnName As String = "USER_" & ActiveUserID.ToString
        Dim rowIndex As Integer
        If Item.Level <> TConfigurationLevel.Program Then
            If Item.Level = TConfigurationLevel.Database Then
                Select Case UserID
                    Case -2
                        columnName = "Program"
                    Case Else
                        columnName = "Database"
                End Select
            Else
                columnName = GetColumnName(UserID)
            End If
            ' DefaultView.Find searches the view's sort key, so the view must be sorted on the
            ' index column. Item.Index must be the bare number AddRow stored. A missing row is
            ' ignored without error.
            rowIndex = dsConfig.Tables("Current").DefaultView.Find(Item.Index)
            If rowIndex >= 0 Then dsConfig.Tables("Current").DefaultView(rowIndex)(columnName) = Value
        End If
    End Sub

    ''' <summary>
    ''' Upserts one row of the database configuration table: it tries an UPDATE first and INSERTs
    ''' only when no row was affected. It returns the affected-row count, so 1 means success and 0
    ''' means failure or an error.
    ''' </summary>
    Private Function SaveKey(ByVal db As Data.Database, ByVal UserID As Integer, ByVal Key As String, ByVal Value As String) As Integer
        Dim result As Integer
        Dim sql As String = String.Empty
        Try
            sql = "UPDATE configuration SET [Value] = ? WHERE UserID = ? AND [Key] = ?"
            result = db.ExecuteNonQuery(sql, Value, UserID, Key)
            If Not result > 0 Then
                sql = "  INSERT INTO configuration ([Key], [Value], UserID) VALUES (?, ?, ?)"
                result = db.ExecuteNonQuery(sql, Key, Value, UserID)
            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Configuration.SaveKey", "")
            result = 0
        End Try
        Return result
    End Function

    ''' <summary>
    ''' In setup mode the user chosen in setup is edited; otherwise the active user is edited.
    ''' </summary>
    Private Sub SaveIntoDataset(ByVal Item As ConfigurationItem, ByVal Value As String)
        If m_setupMode Then
            SaveIntoDataSetInner(Item, Value, m_selectedUserID)
        Else
            SaveIntoDataSetInner(Item, Value, ActiveUserID)
        End If
    End Sub

    ''' <summary>
    ''' Reads a value from "Current". For the active user, Program-level items return their default
    ''' without touching the table, and other levels use "Database" or "USER_" plus the ID. For any
    ''' other user, the column comes from GetColumnName regardless of level. A missing row gives the
    ''' default.
    ''' </summary>
    Private Function GetFromDatasetInner(ByVal Item As ConfigurationItem, ByVal UserID As Integer) As String
        Dim columnName As String = String.Empty
        Dim rowIndex As Integer
        Dim result As String = Item.Default
        If UserID = ActiveUserID Then
            Select Case Item.Level
                Case TConfigurationLevel.Program
                    Return Item.Default
                Case TConfigurationLevel.Database
                    columnName = "Database"
                Case TConfigurationLevel.User
                    columnName = "USER_" & UserID.ToString
            End Select
        Else
            columnName = GetColumnName(UserID)
        End If
        rowIndex = dsConfig.Tables("Current").DefaultView.Find(Item.Index)
        If rowIndex >= 0 Then result = CStr(dsConfig.Tables("Current").DefaultView(rowIndex)(columnName))
        Return result
    End Function

    Private Function GetFromDataset(ByVal Item As ConfigurationItem, ByVal UserID As Integer) As String
        Return GetFromDatasetInner(Item, UserID)
    End Function

    ''' <summary>
    ''' Picks the selected user in setup mode and the active user otherwise, the same rule
    ''' SaveIntoDataset uses.
    ''' </summary>
    Private Function GetFromDataset(ByVal Item As ConfigurationItem) As String
        If m_setupMode Then
            Return GetFromDatasetInner(Item, m_selectedUserID)
        Else
            Return GetFromDatasetInner(Item, ActiveUserID)
        End If
    End Function

    ''' <summary>
    ''' Assigns an object ID to a user's UsersByObjects or UsersByRegObjects setting and writes only
    ''' when the value changes. Example: user 5 currently holds 12; passing 12 writes nothing, and
    ''' passing 7 stores "7". UserID 0 or less is reported and returns False.
    ''' </summary>
    Private Function SetObjectInner(ByVal UserID As Integer, ByVal ObjectID As Integer, ByVal Item As ConfigurationItem) As Boolean
        Dim currentID As Integer
        Try
            If UserID <= 0 Then Throw New Exception("UserID must be greater then 0")
            If dsConfig.Tables("Current").Columns.IndexOf(GetColumnName(UserID)) > -1 Then
                ' For any other item, currentID stays 0, so every nonzero ObjectID is written.
                Select Case Item.Index
                    Case cfgItem.UsersByObjects.Index
                        currentID = GetObjectID(UserID)
                    Case cfgItem.UsersByRegObjects.Index
                        currentID = GetObjectRegID(UserID)
                End Select
                If ObjectID <> currentID Then SaveIntoDataSetInner(Item, ObjectID.ToString, UserID)
            Else
                ' Without an existing user column, the value is written without comparing.
                SaveIntoDataSetInner(Item, ObjectID.ToString, UserID)
            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Configuration.SetObjectInner", "")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Users with ID 0 or less get 0. A stored value that is not an integer is reported, and the
    ''' item's default is returned.
    ''' </summary>
    Private Function GetObjectInner(ByVal UserID As Integer, ByVal Item As ConfigurationItem) As Integer
        If Not UserID > 0 Then
            Return 0
        Else
            Try
                Return CInt(GetFromDataset(Item, UserID))
            Catch ex As Exception
                ErrorReport.ShowError(ex, "Configuration.GetObjectInner", "")
                Return CInt(Item.Default)
            End Try
        End If
    End Function

#End Region


End Class
