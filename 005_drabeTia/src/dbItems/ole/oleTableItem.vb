Imports drabeTia.dbItems.ole
Imports System.Data.OleDb
Namespace dbItems.ole
    ''' <summary>
    ''' Base Class for Treatinf a DataRecord in DataTable.
    ''' </summary>
    ''' <remarks>
    ''' <para>History:2011/11/11 Created</para>
    ''' </remarks>
    Public Class oleTableItem
        Inherits tableItem
        ''' <summary>
        ''' Get Record
        ''' </summary>
        ''' <param name="pDBitem">lsDBitem</param>
        ''' <param name="pDr">DataReader</param>
        ''' <returns>tableItem</returns>
        Public Overridable Function getItem(ByVal pDBitem As oleDbItem, ByVal pDr As OleDbDataReader) As Object
            ' The base returns Nothing for every row. Subclasses override this to map the current
            ' row and must not call Read, because getAllData does.
            Return Nothing
        End Function
    End Class
End Namespace
