' Plain stand-in for the Crystal Reports engine (a renderer that can't be had here): the logon,
' margin, parameter value and export types that the suite names. See Engine.vb.
Namespace CrystalDecisions.Shared

    ''' <summary>The database a report's table is read from, and the account it logs on with.</summary>
    Public Class ConnectionInfo
        Public Property ServerName As String = ""
        Public Property DatabaseName As String = ""
        Public Property UserID As String = ""
        Public Property Password As String = ""
    End Class

    ''' <summary>One table's logon.</summary>
    Public Class TableLogOnInfo
        Public Property TableName As String = ""
        Public Property ConnectionInfo As New ConnectionInfo
    End Class

    Public Class TableLogOnInfos
        Inherits ObjectModel.Collection(Of TableLogOnInfo)
    End Class

    ''' <summary>The four page margins, in twips; a new one has all four at zero.</summary>
    Public Structure PageMargins
        Public topMargin As Integer
        Public leftMargin As Integer
        Public bottomMargin As Integer
        Public rightMargin As Integer
    End Structure

    Public Class ParameterDiscreteValue
        Public Property Value As Object
    End Class

    Public Class ParameterValues
        Inherits List(Of ParameterDiscreteValue)
    End Class

    Public Class ExportOptions
    End Class
End Namespace

Namespace CrystalDecisions.ReportSource

    ''' <summary>A component that makes reports for the report cache.</summary>
    Public Interface ICachedReport
        Property IsCacheable As Boolean
        Property ShareDBLogonInfo As Boolean
        Property CacheTimeOut As TimeSpan
        Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Function GetCustomizedCacheKey(request As RequestContext) As String
    End Interface

    Public Class RequestContext
    End Class

    Public Class CachedReportConstants
        Public Shared ReadOnly DEFAULT_TIMEOUT As New TimeSpan(6, 0, 0)
    End Class
End Namespace

Namespace CrystalDecisions.Windows.Forms

    ''' <summary>Shows a report as the text lines of its print record (see ReportDocument.Render).</summary>
    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.TextBox

        Private source As Object

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = System.Windows.Forms.ScrollBars.Both
        End Sub

        Public Property ReportSource As Object
            Get
                Return source
            End Get
            Set(value As Object)
                source = value
                Lines = CType(value, CrystalDecisions.CrystalReports.Engine.ReportDocument).Render("").ToArray()
            End Set
        End Property
    End Class
End Namespace
