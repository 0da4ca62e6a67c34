Imports System.Windows.Forms
Imports System.Data.Common
Imports drabeTia.dbItems
Imports System.Data.SqlClient
Namespace dbItems.sql
    ''' <summary>
    ''' Base Class for Treating Forms and Controls.
    ''' </summary>
    ''' <remarks>
    ''' <para>History:2011/11/11 Created</para>
    ''' </remarks>
    Public Class frmUtil
        Inherits dbItems.frmUtil

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="pGeneralRegistoryPath">Application Identity</param>
        ''' <param name="pConn">DbConnection</param>
        Sub New(ByVal pGeneralRegistoryPath As String, ByVal pformRegistoryPath As String, ByVal pConn As SqlConnection, ByVal pTheme As themeItem, ByVal pSystemInfo As systemInfoItem, _
                ByVal pGCLineCount As Integer)
            ' Only a SqlConnection is accepted, which binds this variant to SQL Server, while the
            ' base class keeps it as a DbConnection.
            MyBase.New(pGeneralRegistoryPath, pformRegistoryPath, pConn, pTheme, pSystemInfo, pGCLineCount)
        End Sub

    End Class
End Namespace
