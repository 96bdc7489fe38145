' Persists and reads back configuration held by the Configuration class. The print settings are
' kept as one tag-delimited string: SavePrintController builds it from a "PrintControl" table, and
' GetCrystalReportDocument later cuts one operation's custom report name back out of it. Edits to
' the "Current" settings table, whether typed in or made by Clone and SetDefault, stay in memory
' until SaveChanges writes each changed cell to the database. CreateNewDatabase wraps database
' creation in busy and progress state. The remaining functions choose a logo file and its
' placement from the UI culture, and map the configured country to a short code.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls

Partial Public Class Configuration

#Region " Fields "

#End Region ' Fields

#Region " Public Methods "

    '-- Summary:
    '--   Retrieves a part of the PrintController property for the desired document.
    Public Function GetCrystalReportDocument(ByVal operType As TOperType) As String
        ' The result is a single space, not an empty string, whenever the operation or its
        ' CustomRpt element cannot be found or an error occurs. Callers should test for " ".
        Try
            Dim strPrintController As String = PrintController
            Dim iStartPos As Integer
            Dim iEndPos As Integer

            '-- find operation details
            iStartPos = strPrintController.IndexOf("<" & CInt(operType).ToString() & ">") + 3
            iEndPos = strPrintController.IndexOf("</" & CInt(operType).ToString() & ">")
            If iStartPos <= iEndPos Then
                ' Worked example: for "<5><CustomRpt>a.rpt</CustomRpt></5>" and operation 5, the
                ' start is 3 and the end is 31, so this keeps "<CustomRpt>a.rpt</CustomRpt>".
                strPrintController = strPrintController.Substring(iStartPos, iEndPos - iStartPos)
            Else
                Return " "
            End If

            '-- find the custom report
            iStartPos = strPrintController.IndexOf("<CustomRpt>") + "CustomRpt".Length + 2
            iEndPos = strPrintController.IndexOf("</CustomRpt>")
            If iStartPos <= iEndPos Then
                strPrintController = strPrintController.Substring(iStartPos, iEndPos - iStartPos)
            Else
                'return " " if custom report not found
                Return " "
            End If

            Return strPrintController
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Configuration.GetCrystalReportDocument", String.Empty)
            Return " "
        End Try
    End Function

    ''' <summary>
    ''' Builds the string that GetCrystalReportDocument parses. A row with OperName "x", OperType 5
    ''' and last column CustomRpt "a.rpt" becomes
    ''' "&lt;5&gt;&lt;CustomRpt&gt;a.rpt&lt;/CustomRpt&gt;&lt;/5&gt;". The reader only finds the
    ''' report if the last column is named CustomRpt.
    ''' </summary>
    Public Function SavePrintController(ByVal PrintTable As DataTable) As Boolean
        Dim xmlDocBuilder As Text.StringBuilder = New Text.StringBuilder

        Try
            ' A table of the wrong shape returns False without reporting an error, and leaves
            ' PrintController unchanged.
            If PrintTable.TableName <> "PrintControl" Then Return False
            If PrintTable.Columns.Count < 3 Or PrintTable.Rows.Count < 1 Then Return False
            If Not PrintTable.Columns(0).ColumnName = "OperName" Then Return False
            If Not PrintTable.Columns(1).ColumnName = "OperType" Then Return False

            For i As Integer = 0 To PrintTable.Rows.Count - 1
                ' Column 0 (OperName) is never written, because j starts at 1. Only OperType and
                ' the columns after it reach the string.
                For j As Integer = 1 To PrintTable.Columns.Count - 1
                    Select Case j
                        Case 1 '-- column OperType (which is not an xml node)
                            xmlDocBuilder = xmlDocBuilder.Append("<")
                            xmlDocBuilder = xmlDocBuilder.Append(PrintTable.Rows(i)(j))
                            xmlDocBuilder = xmlDocBuilder.Append(">")
                        ' The last column also closes the operation tag opened in Case 1. Case 1
                        ' is tested first, but with at least three columns the last index is 2 or
                        ' more, so the two cases never collide.
                        Case PrintTable.Columns.Count - 1 '-- column CustomRpt contains a close tag for OperType
                            xmlDocBuilder = xmlDocBuilder.Append("<")
                            xmlDocBuilder = xmlDocBuilder.Append(PrintTable.Columns(j).ColumnName)
                            xmlDocBuilder = xmlDocBuilder.Append(">")
                            xmlDocBuilder = xmlDocBuilder.Append(PrintTable.Rows(i)(j))
                            xmlDocBuilder = xmlDocBuilder.Append("</")
                            xmlDocBuilder = xmlDocBuilder.Append(PrintTable.Columns(j).ColumnName)
                            xmlDocBuilder = xmlDocBuilder.Append(">")
                            xmlDocBuilder = xmlDocBuilder.Append("</")
                            xmlDocBuilder = xmlDocBuilder.Append(PrintTable.Rows(i)(1))
                            xmlDocBuilder = xmlDocBuilder.Append(">")
                        Case Else
                            xmlDocBuilder = xmlDocBuilder.Append("<")
                            xmlDocBuilder = xmlDocBuilder.Append(PrintTable.Columns(j).ColumnName)
                            xmlDocBuilder = xmlDocBuilder.Append(">")
                            xmlDocBuilder = xmlDocBuilder.Append(PrintTable.Rows(i)(j))
                            xmlDocBuilder = xmlDocBuilder.Append("</")
                            xmlDocBuilder = xmlDocBuilder.Append(PrintTable.Columns(j).ColumnName)
                            xmlDocBuilder = xmlDocBuilder.Append(">")
                    End Select
                Next
            Next
            ' PrintController is assigned only once every row has been built, so an exception part
            ' way through leaves the old value in place.
            PrintController = xmlDocBuilder.ToString
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Configuration.SavePrintController", String.Empty)
            Return False
        End Try

        Return True
    End Function

    '-- Summary:
    '--   Save all modifications held in the current DataTable
    Public Sub SaveChanges(ByVal db As Data.Database)
        ' GetChanges returns a separate table holding only the modified rows, or Nothing when
        ' there are none. AcceptChanges is therefore applied to the source table further down, so
        ' those rows are not reported as changed again.
        Dim dtChanges As DataTable = dsConfig.Tables("Current").GetChanges(DataRowState.Modified)
        Dim colIndex As Integer = 0
        Dim lastID As Integer = 0
        Dim iProgressIndex As Integer = 0
        Dim cfgItem As ConfigurationItem
        If dtChanges Is Nothing Then
            Exit Sub
        ElseIf m_setupMode Then
            SetMDIPercent(0)
            For Each rowChanged As DataRow In dtChanges.Rows
                iProgressIndex += 1
                ' Columns before index 3 are never compared. Each changed cell from index 3 onward
                ' is saved on its own.
                For colIndex = 3 To dtChanges.Columns.Count - 1
                    If rowChanged(colIndex, DataRowVersion.Original) <> rowChanged(colIndex, DataRowVersion.Current) Then
                        cfgItem.Index = rowChanged("Index").ToString
                        cfgItem.Default = rowChanged("Default").ToString
                        cfgItem.Level = CType(rowChanged("Level"), TConfigurationLevel)
                        Select Case dtChanges.Columns(colIndex).ColumnName
                            Case "Program"
                                SaveNode(cfgItem, rowChanged(colIndex).ToString)
                            Case "Database"
                                ' The Database column is saved with -1 in place of a user ID.
                                lastID = SaveKey(db, -1, (CFGKeyName & cfgItem.Index).ToString, rowChanged(colIndex).ToString)
                            Case Else
                                ' Other columns are expected to be named like "USER_12". Dropping
                                ' the first five characters gives the user ID 12 that SaveKey
                                ' receives.
                                lastID = SaveKey(db, CType(dtChanges.Columns(colIndex).ColumnName.Substring(5), Integer), _
                                                (CFGKeyName & cfgItem.Index).ToString, rowChanged(colIndex).ToString)
                        End Select
                    End If
                Next
                ' Progress is the share of rows processed. For example, after the 2nd of 4 rows
                ' the bar shows 50.
                SetMDIPercent(iProgressIndex / dtChanges.Rows.Count * 100.0)
            Next

            '-- Free the memory after all changes
            '-- are saved and reload the configuration table
            dtChanges.Dispose()
            dsConfig.Tables("Current").AcceptChanges()
            ' In setup mode the whole configuration is reloaded from the database after saving, so
            ' the table reflects what was actually stored.
            Load(db)
            '-- dispose the ProgressBar
            SetMDIPercent(-1)
        Else
            For Each rowChanged As DataRow In dtChanges.Rows
                ' Outside setup mode only the Database column and the active user's USER_ column
                ' are examined. Changes in any other user's column are dropped by the
                ' AcceptChanges below without being saved.
                If rowChanged("Database", DataRowVersion.Original) <> rowChanged("Database", DataRowVersion.Current) Then
                    cfgItem.Index = rowChanged("Index").ToString
                    cfgItem.Default = rowChanged("Default").ToString
                    cfgItem.Level = CType(rowChanged("Level"), TConfigurationLevel)
                    lastID = SaveKey(db, -1, (CFGKeyName & cfgItem.Index).ToString, rowChanged("Database").ToString)
                End If
                'if user values are modified
                '-> retrieve columns with user values and save the modified ones
                If rowChanged("USER_" & ActiveUserID.ToString, DataRowVersion.Original) <> rowChanged("USER_" & ActiveUserID.ToString, DataRowVersion.Current) Then
                    cfgItem.Index = rowChanged("Index").ToString
                    cfgItem.Default = rowChanged("Default").ToString
                    cfgItem.Level = CType(rowChanged("Level"), TConfigurationLevel)
                    ' The name looked up is "USER_" & ActiveUserID, so taking Substring(5) gives
                    ' back ActiveUserID. For example, user 7 gives "USER_7" and then 7.
                    lastID = SaveKey(db, CType(dtChanges.Columns("USER_" & ActiveUserID.ToString).ColumnName.Substring(5), Integer), _
                                    (CFGKeyName & cfgItem.Index).ToString, rowChanged("USER_" & ActiveUserID.ToString).ToString)
                End If
            Next
            dtChanges.Dispose()
            dsConfig.Tables("Current").AcceptChanges()
        End If
    End Sub

    '-- Summary:
    '--   Copies settings from a source user to a destination user.
    '--   srcUserID is the ID of the source user.
    '--   destUserID is the ID of the destination user.
    Public Sub Clone(ByVal srcUserID As Integer, ByVal destUserID As Integer)
        ' Only the in-memory rows change, and they become Modified. Nothing reaches the database
        ' until SaveChanges runs and picks them up.
        Dim destColName As String = GetColumnName(destUserID)
        Dim srcColName As String = GetColumnName(srcUserID)
        For Each row As DataRow In dsConfig.Tables("Current").Rows
            row(destColName) = row(srcColName)
        Next
    End Sub

    '-- Summary:
    '--   Copies settings for a selected user from the common table.
    Public Sub SetDefault(ByVal srcUserID As Integer)
        ' Each row first receives its Default value. For an ID above 0, rows at Local level then
        ' take the Database value instead; IDs of 0 or less always end up with Default.
        Dim destColName As String = GetColumnName(srcUserID)
        For Each row As DataRow In dsConfig.Tables("Current").Rows
            row(destColName) = row("Default")
            If srcUserID > 0 Then
                If CType(row("Level").ToString, TConfigurationLevel) = TConfigurationLevel.Local Then
                    row(destColName) = row("Database")
                End If
            End If
        Next
    End Sub

#Region "Create New Database"

    ''' <summary>
    ''' Returns the new database, or Nothing when no name is given or creation fails. The caller
    ''' must handle Nothing in both cases.
    ''' </summary>
    Public Function CreateNewDatabase(ByVal details As Data.DatabaseInfo) As Data.Database
        Dim db As Data.Database = Nothing

        ' No busy state or progress bar has been set yet at this point, so returning early needs
        ' no cleanup.
        If String.IsNullOrEmpty(details.DatabaseName) Then
            ' just exit without notifying the user
            ' as this is part of the main application flow - the user
            ' just clicked Cancel and there is no parameterless constructor
            Return Nothing
        End If

        Try

            ' Set busy state to true - so we avoid re-entry in form elements
            ' Display MDI Progress bar
            Busy(True)
            SetMDIPercent(0)
            ' Create new database
            db = Data.DatabaseFactory.CreateNewDatabase(details)

            ' Get the Lots value method from the database.
            NewbaseLotsMethod(db)

            SetMDIPercent(100)
        Catch ex As IO.IOException
            ' An IOException is reported to the user as the database already being in use.
            db = Nothing
            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseAlreadyInUse"), _
                              Resources.Dictionary.GetResource("strNewBaseError"), _
                              Controls.MIMessageBox.MIMessageBoxButtons.OK, _
                              Controls.MIMessageBox.MIMessageBoxIcon.Error)
        Catch ex As Exception
            db = Nothing
            ErrorReport.ShowError(ex, "btnNewBase_Click", _
                                  Resources.Dictionary.GetResource("strNewBaseError"))
        Finally
            ' The Finally block runs on success and on both failure paths. It hides the progress
            ' bar and clears the busy state, so the form never stays locked.
            SetMDIPercent(-1)
            Busy(False)
        End Try

        Return db
    End Function

#End Region ' Create New Database

#End Region ' Public Methods

#Region " Dictionary.Culture "
    ''' <summary>
    ''' Looks for a logo in the application folder in this order: LOGO_&lt;culture&gt;.JPG,
    ''' LOGO_&lt;culture&gt;.BMP, LOGO.JPG, LOGO.BMP. The culture part comes from
    ''' CultureAbbreviation, so under de-DE the first candidate is LOGO_DE.JPG. Returns "" when none
    ''' exists.
    ''' </summary>
    Public Function LogoName() As String
        Dim strLogo As String = IO.Path.Combine(ApplicationPath, "LOGO_" & CultureAbbreviation() & ".JPG")
        If IO.File.Exists(strLogo) = True Then
            Return strLogo
        Else
            strLogo = IO.Path.Combine(ApplicationPath, "LOGO_" & CultureAbbreviation() & ".BMP")
            If IO.File.Exists(strLogo) = True Then
                Return strLogo
            Else
                strLogo = IO.Path.Combine(ApplicationPath, "LOGO.JPG")
                If IO.File.Exists(strLogo) = True Then
                    Return strLogo
                Else
                    strLogo = IO.Path.Combine(ApplicationPath, "LOGO.BMP")
                    If IO.File.Exists(strLogo) = True Then
                        Return strLogo
                    End If
                End If
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns where the logo should be drawn inside the given field, in twips. If there is no
    ''' logo, the image cannot be loaded, or it is larger than the field in either direction, the
    ''' whole field is returned unchanged.
    ''' </summary>
    Public Function LogoFieldSize(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer) As Rectangle
        Dim strLogoName As String = LogoName()
        If strLogoName = String.Empty Then
            Return New Rectangle(Left, Top, Width, Height)
        Else
            Try
                Using img As System.Drawing.Bitmap = System.Drawing.Bitmap.FromFile(strLogoName)
                ' Pixels divided by DPI give inches, and 1440 twips make one inch. For example,
                ' 150 px at 96 DPI gives 2250 twips.
                Dim logoHeight As Integer = img.Height / img.VerticalResolution * 1440
                Dim logoWidth As Integer = img.Width / img.HorizontalResolution * 1440
                If logoWidth > Width Or logoHeight > Height Then Return New Rectangle(Left, Top, Width, Height)
                Dim logoSize As New Rectangle
                logoSize.Width = logoWidth
                logoSize.Height = logoHeight
                ' Centres the logo in the field. A 4500-twip-wide logo in a 6000-twip field starts
                ' 750 twips right of Left.
                logoSize.X = Left + (Width - logoWidth) / 2
                logoSize.Y = Top + (Height - logoHeight) / 2
                Return logoSize
                End Using
            Catch ex As Exception
                Return New Rectangle(Left, Top, Width, Height)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Maps the current UI culture name to a two-letter code used in logo file names. "zu-ZA" maps
    ''' to EN, and any culture not listed falls back to "BG".
    ''' </summary>
    Public Function CultureAbbreviation(Optional ByVal isUsedForCultureInfo As Boolean = False) As String

        Select Case System.Globalization.CultureInfo.CurrentUICulture.Name

            Case "en-US", "zu-ZA"
                Return "EN"
            Case "de-DE"
                Return "DE"
            Case "ru-RU"
                Return "RU"
            Case "tr-TR"
                Return "TR"
            Case "sq-AL"
                Return "SQ"
            Case "sr-Latn-CS"
                Return "SR"
            Case "ro-RO"
                Return "RO"
            Case "el-GR"
                Return "EL"
            Case "es-ES"
                Return "ES"
            Case "hy-AM"
                Return "HY"
            Case "ka-GE"
                Return "KA"
            Case "pl-PL"
                Return "PL"
            Case "uk-UA"
                Return "UK"
            Case "lv-LV"
                Return "LV"
            Case "fi-FI"
                Return "FI"
            Case "ar-DZ"
                Return "AR"
            Case "tk-TM"
                Return "TK"
            Case Else
                Return "BG"
        End Select

    End Function

    ''' <summary>
    ''' Maps the configured Country to a short code. Other maps to "US", and the two Romania values
    ''' give different codes ("RO" and "RA").
    ''' </summary>
    Public Function ActiveCountryAbbreviation() As String

        Dim abbreviation As String = String.Empty

        Select Case Country

            Case TCountry.Armenia
                abbreviation = "AM"
            Case TCountry.Australia
                abbreviation = "AU"
            Case TCountry.Belarus
                abbreviation = "BY"
            Case TCountry.Bulgaria
                abbreviation = "BG"
            Case TCountry.Canada
                abbreviation = "CA"
            Case TCountry.Cyprus
                abbreviation = "CY"
            Case TCountry.Georgia
                abbreviation = "GE"
            Case TCountry.Greece
                abbreviation = "EL"
            Case TCountry.Kazahstan
                abbreviation = "KZ"
            Case TCountry.Kenya
                abbreviation = "KE"
            Case TCountry.Tanzania
                abbreviation = "TZ"
            Case TCountry.Malta
                abbreviation = "MT"
            Case TCountry.Mexico
                abbreviation = "MX"
            Case TCountry.Moldova
                abbreviation = "MD"
            Case TCountry.Romania1990
                abbreviation = "RO"
            Case TCountry.Russia
                abbreviation = "RU"
            Case TCountry.Spain
                abbreviation = "SP"
            Case TCountry.UK
                abbreviation = "UK"
            Case TCountry.USA
                abbreviation = "US"
            Case TCountry.South_Africa
                abbreviation = "ZA"
            Case TCountry.Germany
                abbreviation = "DE"
            Case TCountry.Azerbaijan
                abbreviation = "AZ"
            Case TCountry.Turkey
                abbreviation = "TR"
            Case TCountry.Poland
                abbreviation = "PL"
            Case TCountry.Romania
                abbreviation = "RA"
            Case TCountry.Zambia
                abbreviation = "ZM"
            Case TCountry.Great_Britain
                abbreviation = "GB"
            Case TCountry.Latvia
                abbreviation = "LV"
            Case TCountry.UAE
                abbreviation = "UE"
            Case TCountry.Oman
                abbreviation = "OM"
            Case TCountry.Cuba
                abbreviation = "CU"
            Case TCountry.Finland
                abbreviation = "FI"
            Case TCountry.Kyrgyzstan
                abbreviation = "KG"
            Case TCountry.Saudi_Arabia
                abbreviation = "SA"
            Case TCountry.Turkmenistan
                abbreviation = "TM"
            Case TCountry.Other
                abbreviation = "US"
            Case TCountry.Kuwait
                abbreviation = "KW"
            Case TCountry.Bahrain
                abbreviation = "BH"
            Case TCountry.Nigeria
                abbreviation = "NG"
            Case TCountry.Uzbekistan
                abbreviation = "UZ"
            Case TCountry.Uganda
                abbreviation = "UG"
            Case TCountry.Malawi
                abbreviation = "MW"
            Case Else
                ' A country not listed stops debug builds here. In release builds the function
                ' returns an empty string.
                Debug.Assert(False, "Unhandeled country.")

        End Select

        Return abbreviation

    End Function

#End Region 'Dictionary.Culture

End Class
