' Describes an additional page of customer data: its book, name, description and view, and how it
' relates to the customer through a named field. FieldName maps each property to its column, with
' num_doc for Id. RelationFieldName is stored under the column name RelationField, not under its
' own name.
Namespace CRM.EntityObjects

    Public Class CLS_CustomerAdditionalInfo

        Class FieldName

            Public Const Id As String = "num_doc"

            Public Const BookId As String = "BookId"

            Public Const PageName As String = "PageName"

            Public Const PageDescription As String = "PageDescription"

            Public Const RelationType As String = "RelationType"

            Public Const RelationFieldName As String = "RelationField"

            Public Const ViewId As String = "ViewId"

        End Class

        ''' <summary>
        ''' The explicit values 0 and 1 fix the number stored for RelationType, and a new instance
        ''' defaults to OneToOne (0).
        ''' </summary>
        Public Enum eRelationType
            OneToOne = 0
            OneToMany = 1
        End Enum

        Public Property Id As Integer

        Public Property BookId As Integer

        Public Property PageName As String = String.Empty

        Public Property PageDescription As String = String.Empty

        Public Property RelationType As eRelationType

        Public Property RelationFieldName As String = String.Empty

        Public Property ViewId As Integer


    End Class

End Namespace
