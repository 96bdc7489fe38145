' Binds a DataSet to a Crystal report, localizes its placeholder text, and then previews or prints
' it. LoadDocument must run first, because it stores the report that the preview form,
' PrintDocument and ParseResources all read through the crystalRPT field. ParseResources walks
' every report object. It swaps text that starts with "strRPT" for a Dictionary resource via
' ParseText, and it applies the configured price format to fields. Preview and print failures are
' caught and reported as False.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Telbebex.Resources

Namespace Nomenclatures
Public Class PrintListManager

    Private config As Setup.Configuration
    Private crystalRPT As ReportClass
    Private dsDocumentData As DataSet
    Private docTitle As String

    Public Property Document() As ReportClass
        Get
            Return crystalRPT
        End Get
        Set(ByVal value As ReportClass)
            crystalRPT = value
        End Set
    End Property

    Public ReadOnly Property DocumentTitle() As String
        Get
            Return docTitle
        End Get
    End Property


    Public Sub New(ByVal cfg As Setup.Configuration)

        config = cfg

    End Sub

    Public Sub LoadDocument(ByVal rpt As ReportClass, ByVal dsData As DataSet)

        ' The report is stored before ParseResources runs, because that method reads the
        ' crystalRPT field rather than its argument.
        crystalRPT = rpt
        dsDocumentData = dsData
        CType(rpt, ReportDocument).SetDataSource(dsDocumentData)

        ParseResources(rpt)

    End Sub

    Public Function PreviewDocument(ByVal title As String) As Boolean

        Try
            docTitle = title
            ' The form gets this manager, so it can read Document and DocumentTitle; docTitle is
            ' therefore set before the form opens.
            Dim PLF As New PrintListForm(Me)
            PLF.ShowDialog()
            Return True
        Catch ex As Exception
            Return False

        End Try


    End Function

    Public Function PrintDocument() As Boolean

        Try
            ' Prints one copy, uncollated, with a start and end page of 0.
            CType(crystalRPT, ReportDocument).PrintToPrinter(1, False, 0, 0)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub ParseResources(ByVal lc_CrystalRPT)
        Try
            For Each section As CrystalDecisions.CrystalReports.Engine.Section In CType(crystalRPT, ReportDocument).ReportDefinition.Sections
                For Each rprtObj As ReportObject In section.ReportObjects
                    If TypeOf rprtObj Is TextObject Then
                        Dim txtObject As TextObject = CType(rprtObj, TextObject)
                        ' Only text that still has at least six characters after trimming is
                        ' checked for the case-insensitive "strRPT" prefix.
                        If (txtObject.Text.Length >= 7 AndAlso txtObject.Text.Trim.Length >= 6) Then
                            If (txtObject.Text.Trim.Substring(0, 6).ToLower = "strRPT".ToLowerInvariant) Then
                                txtObject.Text = ParseText(txtObject.Text)
                            End If
                        End If
                    ElseIf TypeOf rprtObj Is FieldObject Then
                        Dim fldObject As FieldObject = CType(rprtObj, FieldObject)
                        ' System defaults are turned off for every field, not only for price
                        ' fields.
                        fldObject.FieldFormat.CommonFormat.EnableUseSystemDefaults = False

                        ' Contains is case-sensitive, so only names containing exactly "PriceOut"
                        ' get the configured decimals and rounding.
                        If fldObject.Name.Contains("PriceOut") Then
                            fldObject.FieldFormat.NumericFormat.DecimalPlaces = config.CrystalFormatPrice
                            fldObject.FieldFormat.NumericFormat.RoundingFormat = config.CrystalRoundingPrice
                        End If


                    End If
                Next
            Next
        Catch ex As Exception
            'OK
        End Try
    End Sub

    Private Function ParseText(ByVal resource As String) As String
        Dim resEndString As String = String.Empty
        Dim resStartString As String = String.Empty
        Try
            ' For example, " strRPTTotal:" keeps its leading space and trailing colon, drops all
            ' colons, and looks up "strRPTTotal". An empty string throws here and returns
            ' String.Empty.
            If resource.Substring(0, 1) = " " Then
                resStartString = " "
            End If
            resource = resource.Trim
            If resource.Substring(resource.Length - 1, 1) = ":" Then
                resEndString = ":"
            End If
            resource = resource.Replace(":", "")
            Return resStartString & Dictionary.GetResource(resource) & resEndString
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Class
End Namespace
