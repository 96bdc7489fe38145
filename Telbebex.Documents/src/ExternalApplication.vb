' Describes and launches an external print program identified by its path. The program receives
' the document number, operation type, printer and copy count, taken from the first row of an
' OperationHeader table. Its display caption is the registry value name whose data equals the
' path, or the path itself when none matches.
Imports Microsoft.Win32

Public Class ExternalApplication

    Private m_filePath As String
    ''' <summary>
    ''' Stays Nothing after the path-only constructor. Print needs it filled.
    ''' </summary>
    Private m_dsSource As DataSet

    Public Sub New(ByVal filePath As String)
        m_filePath = filePath
        m_dsSource = Nothing
    End Sub

    Public Sub New(ByVal filePath As String, ByVal sourceDataSet As DataSet)
        m_filePath = filePath
        m_dsSource = sourceDataSet
    End Sub

    Public Sub Print(ByVal printerPath As String, ByVal copies As Integer)
        Try
            ' Nothing is started unless the data set has an OperationHeader table. Only the first
            ' row of that table supplies the arguments.
            If m_dsSource.Tables.Contains("OperationHeader") Then
                Dim startInfo As New System.Diagnostics.ProcessStartInfo
                Dim fiscalNumber As String = String.Empty

                ' InvoiceNo is used when the column exists and is non-blank; otherwise ReceiptNo
                ' is used.
                If m_dsSource.Tables("OperationHeader").Columns.Contains("InvoiceNo") AndAlso _
                m_dsSource.Tables("OperationHeader").Rows(0)("InvoiceNo").ToString.Trim <> String.Empty Then
                    fiscalNumber = m_dsSource.Tables("OperationHeader").Rows(0)("InvoiceNo").ToString.Trim
                Else
                    fiscalNumber = m_dsSource.Tables("OperationHeader").Rows(0)("ReceiptNo").ToString.Trim
                End If

                ' The arguments are built as, for example, 1001 2 "Printer A" 3. The printer path
                ' is quoted so that spaces in it survive.
                With startInfo
                    .FileName = m_filePath
                    .Arguments = fiscalNumber & " "
                    .Arguments &= _
                        m_dsSource.Tables("OperationHeader").Rows(0)("OperType").ToString.Trim & " "
                    .Arguments &= """" & printerPath & """ "
                    .Arguments &= copies
                End With
                ' Starts the program without waiting for it. A failure to start is reported, not
                ' thrown.
                System.Diagnostics.Process.Start(startInfo)
            End If
        Catch ex As Exception
            Controls.ErrorReport.ShowError(ex, "PrintCenter.ExternalApplication.Print(" & printerPath & ", " & copies & ")", "")
        End Try
    End Sub

    Public Function GetExternalExeDetails() As ExternalExeDetails
        Dim exeDetails As ExternalExeDetails

        exeDetails.Caption = GetExternalApplicationNameByPath()
        exeDetails.Type = String.Empty
        exeDetails.Description = String.Empty
        exeDetails.FileName = m_filePath

        Return exeDetails
    End Function

    Private Function GetExternalApplicationNameByPath() As String
        Dim caption As String = m_filePath
        ' The key is opened read-only under LocalMachine. When the key is absent, the path itself
        ' stays the caption.
        Dim printCenterKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Telbebex\Warehouse Pro\Print Center", False)

        If Not printCenterKey Is Nothing Then
            Dim printCenterNames() As String = printCenterKey.GetValueNames
            For Each name As String In printCenterNames
                ' Value names serve as captions, and the first one whose data equals the path
                ' exactly is used.
                If printCenterKey.GetValue(name) = m_filePath Then
                    caption = name
                    Exit For
                End If
            Next
            printCenterKey.Close()
        End If
        Return caption
    End Function

#Region "Public Structures"

    Public Structure ExternalExeDetails
        Dim Caption As String
        Dim Description As String
        Dim Type As String
        Dim FileName As String
    End Structure

#End Region

End Class
