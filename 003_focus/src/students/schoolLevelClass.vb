' Adds a free-text class name to the inherited school type and grade pair, so one object names a
' single class within a school and grade.
Imports System.Data.OleDb

Namespace students
    Public Class schoolLevelClass : Inherits schoolLevelItem
#Region "Variable Declaration"
        Protected vClassName As String = String.Empty
#End Region
#Region "Property Declaration"
        Public Property ClassName() As String
            Get
                Return Me.vClassName
            End Get
            Set(ByVal value As String)
                Me.vClassName = value
            End Set
        End Property
#End Region
#Region "Constructor"
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal pSchCode As SCHOOL_CODE, ByVal pLevel As Integer, ByVal pClassName As String)
            MyBase.New()
            ' SchCode is set before Level because the inherited Level setter checks the value
            ' against the current SchCode. Reversed, the level would be checked against the
            ' default Other, which allows only 1 to 3.
            Me.SchCode = pSchCode
            Me.Level = pLevel
            Me.ClassName = pClassName
        End Sub
#End Region
#Region "Function"
#End Region
    End Class
End Namespace
