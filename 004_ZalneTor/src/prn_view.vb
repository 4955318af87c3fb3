Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Public Class prn_view
    ' Shows the report ReportFile with every table logged on to the database xdata_f.
    Private Sub prn_view_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim rptobj As New ReportDocument
        rptobj.Load(ReportFile)
        Dim myConnectionInfo As New ConnectionInfo
        myConnectionInfo.DatabaseName = Trim(xdata_f)
        Dim myTableLogOnInfo As TableLogOnInfo
        For Each aTable As Table In rptobj.Database.Tables
            myTableLogOnInfo = aTable.LogOnInfo
            myTableLogOnInfo.ConnectionInfo = myConnectionInfo
            aTable.ApplyLogOnInfo(myTableLogOnInfo)
        Next
        CrystalReportViewer1.ReportSource = rptobj
    End Sub
End Class
