Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Modules

Namespace eBook.BusinessLayer.InternalBooks
''' <summary>
''' Book of the subset configurations that the data layer's CLS_Subset reads and writes under its BookName: one header
''' row per subset and one detail row per process, with the columns of ModSubsetFields (Id and the detail's SubSetId
''' are the ones its queries select by).
''' </summary>
Public Class CLS_SubSet_Sist
    Inherits CLS_InternalBook

    Public Const m_BookName As String = Global.LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Subset.BookName & "|Configuración de subconjuntos"

    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Dim Coll As New CLS_Template_Field_Collection
        Dim Numbers As Integer = 0
        ' Name, type and length of each field, header first and then the process rows.
        Dim Header As String() = {SUBSET_ID, "Autoincrementable", SUBSET_CODE, "TEXTO|50", SUBSET_TITLE, "TEXTO|100",
            SUBSET_SOURCE_TYPE, "ENTERO", SUBSET_SOURCE_ID, "ENTERO", SUBSET_FILTER_ID, "ENTERO", SUBSET_ALLOW_NEW, "ENTERO",
            SUBSET_ALLOW_EDIT, "ENTERO", SUBSET_DISPLAY_EXCEL, "ENTERO", SUBSET_MULTISELECT, "ENTERO", SUBSET_DISPLAY_EMAIL, "ENTERO",
            SUBSET_EMAIL_TEMPLATE, "ENTERO", SUBSET_DISPLAY_PREVIEW, "ENTERO", SUBSET_READONLY, "ENTERO", SUBSET_ALLOW_DELETE, "ENTERO",
            SUBSET_ALLOW_EDIT_ON_GRID, "ENTERO", SUBSET_ID_CICLO_DE_FIRMAS, "ENTERO", SUBSET_PERMISOABC, "ENTERO", SUBSET_GENERATE_FILE, "ENTERO",
            SUBSET_SOURCE_TYPE_DETAIL, "ENTERO", SUBSET_SOURCE_ID_DETAIL, "ENTERO", SUBSET_SOURCE_DETAIL, "ENTERO",
            SUBSET_RELATIONSHIP_FIELD_DET, "TEXTO|128", SUBSET_RELATIONSHIP_FIELD_ENC, "TEXTO|128"}
        Dim Detail As String() = {"SubSetId", "ENTERO", PROCESS_NAME, "TEXTO|100", PROCESS_PATH, "TEXTO|255", PROCESS_PARAMETERS, "TEXTO|255",
            PROCESS_UPDATE, "ENTERO", PROCESS_VISIBLE, "ENTERO"}
        For Each Section As String() In {Header, Detail}
            For i As Integer = 0 To Section.Length - 1 Step 2
                Dim TypeAndLength As String() = Section(i + 1).Split("|"c)
                Dim fld As New CLS_Template_Fields
                With fld
                    .Coord_X = 5
                    .Coord_Y = 5 + 10 * i
                    .Description = Section(i)
                    .FieldName = Section(i)
                    .FieldType = TypeAndLength(0)
                    .isMandatory = (Section(i) = SUBSET_CODE)
                    .Length = If(TypeAndLength.Length > 1, CInt(TypeAndLength(1)), 0)
                    .Letter = If(TypeAndLength.Length > 1, String.Empty, Global.LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Doc_Num03.GetLetter(Numbers))
                    If TypeAndLength.Length = 1 Then Numbers += 1
                    .Read_Only = False
                    .SectionType = If(Section Is Header, "E"c, "D"c)
                    .TabIndex = 2 * i
                End With
                Coll.Add(fld)
            Next
        Next
        Return Coll
    End Function

End Class
End Namespace
