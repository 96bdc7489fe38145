' Builds and runs a SQL query that lists transformation documents, one row per account, partner,
' object, date and operator, with a total of quantity times a chosen price column. The public list
' method builds the OperType IN clause and stores the date bounds in fields.
' GetTransformationFilter then reads those fields and the configured object ID to add more
' conditions, so it depends on values set earlier in the same call.
Imports System.Text.RegularExpressions
Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup

Public Class DocumentsDBL
    Private config As Configuration
    Private dbReplication As Telbebex.Data.Database
    Private formattedDateFrom As String
    Private formattedDateTo As String

    Public Sub New(ByVal db As Telbebex.Data.Database, ByVal cfg As Configuration)
        dbReplication = db
        config = cfg
    End Sub

#Region "Transformation Documents"

    Public Function GetTransformationDocumentsList(ByVal operTypes() As TOperType, ByVal strPrice As String, ByVal dateFrom As String, ByVal dateTo As String) As System.Data.DataView
        Dim sqlStatement As String
        Dim oper As String = String.Empty
        ' Strips every non-word character from the price column name, so "Price'1 " becomes
        ' "Price1"; a Nothing argument gives an empty string.
        Dim priceColumn As String = If(strPrice Is Nothing, String.Empty, Regex.Replace(strPrice, "[^\w]", String.Empty))

        ' An empty array adds no OperType condition.
        If operTypes.Length > 0 Then
            oper = " AND OperType IN ("
            For Each operType As TOperType In operTypes
                oper = oper & operType & ","
            Next
            ' With values 1 and 3 the loop gives " AND OperType IN (1,3,", and dropping the
            ' trailing comma closes it as "(1,3)".
            oper = oper.Substring(0, oper.Length - 1) & ")"
        End If

        formattedDateFrom = dateFrom
        formattedDateTo = dateTo

        sqlStatement = "SELECT operations.Acct AS Acct,  " & _
                              "partners.Company AS Company, " & _
                              "objects.Name AS ObjectName, " & _
                              "operations.Date AS DocDate,  " & _
                              "users.Name AS OperatorName,  " & _
                              "SUM(operations.Qtty * operations." & priceColumn & ") AS Total  " & _
                        "FROM partners, operations, objects, users " & _
                        "WHERE partners.ID = operations.PartnerID " & _
                        "AND objects.ID = operations.ObjectID " & _
                        "AND operations.OperatorID = users.ID" & _
                        oper & _
                        GetTransformationFilter() & _
                        " GROUP BY operations.Acct, partners.Company, operations.Date, objects.Name, users.Name"
        ' Returns the default view of the first table in the result set.
        Return dbReplication.ExecuteDataset(sqlStatement, "Transformation").Tables(0).DefaultView
    End Function


    Private Function GetTransformationFilter() As String
        Dim objectID As Int32
        Dim sql As String = String.Empty

        ' An object ID of zero or less adds no object condition.
        objectID = config.GetObjectID(Nothing, False)
        If objectID > 0 Then
            sql = " AND operations.ObjectID = " & objectID
        End If

        ' Each bound is used only when it is not Nothing, and both bounds are inclusive. Single
        ' quotes are doubled so a date value cannot end the SQL string literal.
        If formattedDateFrom Is Nothing AndAlso formattedDateTo Is Nothing Then
            sql = sql & String.Empty
        ElseIf formattedDateFrom IsNot Nothing AndAlso formattedDateTo Is Nothing Then
            sql = sql & " AND operations.Date >= '" & formattedDateFrom.Replace("'", "''") & "'"
        ElseIf formattedDateFrom Is Nothing AndAlso formattedDateTo IsNot Nothing Then
            sql = sql & " AND operations.Date <= '" & formattedDateTo.Replace("'", "''") & "'"
        ElseIf formattedDateFrom IsNot Nothing AndAlso formattedDateTo IsNot Nothing Then
            sql = sql & " AND operations.Date >= '" & formattedDateFrom.Replace("'", "''") & "' AND operations.Date <= '" & formattedDateTo.Replace("'", "''") & "'"
        End If

        Return sql
    End Function
#End Region

End Class
