' Wraps rptFeedbackReport as a component that the report viewer can cache. CreateReport builds a
' new report instance, and the property getters fix the caching behaviour: cacheable, database
' logon not shared, and the library's default timeout. Every setter discards its value, so outside
' code cannot change these settings.
Option Explicit On 
Imports System.ComponentModel

<ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class CachedrptFeedbackReport
    Inherits Component
    Implements CrystalDecisions.ReportSource.ICachedReport

    Public Sub New()

        MyBase.New()
    End Sub


    Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Do nothing
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Do nothing
        End Set
    End Property

    Public Overridable Property CacheTimeOut() As TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            ' Takes the library's default timeout constant instead of a fixed span of its own.
            Return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal value As TimeSpan)
            ' Do nothing
        End Set

    End Property

    Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim rptDoc As rptFeedbackReport = New rptFeedbackReport()
        ' The new report receives this component's Site, so it sits in the same container as its
        ' wrapper.
        rptDoc.Site = Me.Site
        Return rptDoc
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        ' No custom key is built, and Nothing is returned whatever the request contains.
        Dim key As [String] = Nothing
        Return key
    End Function

End Class
