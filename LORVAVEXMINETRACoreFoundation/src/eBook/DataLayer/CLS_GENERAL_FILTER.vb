Namespace Common.DataLayer
    ''' <summary>
    ''' Condición simple (campo, comparador, valor) para Functions.GetSimpleQueryTable.
    ''' </summary>
    Public Class CLS_GENERAL_FILTER
        ''' <summary>
        ''' JoinOperator is always assigned by the constructor; None is the zero value.
        ''' </summary>
        Public Enum JoinFilterOperator
            None = 0
            [And] = 1
            [Or] = 2
        End Enum

        ''' <summary>
        ''' Equal is the zero value, so a Comparator holding 0 yields "=" in ComparatorText.
        ''' </summary>
        Public Enum Comparators
            Equal = 0
            Not_Equal = 1
            Greater_than = 2
            Less_than = 3
        End Enum

        Public Property JoinOperator As JoinFilterOperator
        Public Property FieldName As String
        Public Property Comparator As Comparators
        Public Property Value As Object

        ''' <summary>
        ''' Stores all four arguments as given, with no checks. FieldName and Value may be Nothing.
        ''' </summary>
        Public Sub New(ByVal JoinOperator As JoinFilterOperator, ByVal FieldName As String, ByVal Comparator As Comparators, ByVal Value As Object)
            Me.JoinOperator = JoinOperator
            Me.FieldName = FieldName
            Me.Comparator = Comparator
            Me.Value = Value
        End Sub

        Public ReadOnly Property ComparatorText As String
            Get
                ' Maps the enum to its SQL operator text. Equal, and any number outside the listed
                ' cases such as 9, falls through to the final "=".
                Select Case Comparator
                    Case Comparators.Not_Equal : Return "<>"
                    Case Comparators.Greater_than : Return ">"
                    Case Comparators.Less_than : Return "<"
                End Select
                Return "="
            End Get
        End Property
    End Class
End Namespace
