Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' Balances of the accounts by year, month and department (the columns the account reports filter
    ''' on: Cve_Ano, Cve_Mes, Cve_Cuenta, Cve_Depto); the budget book takes its template from here.
    ''' </summary>
    Public Class CLS_SaldoBAL

        Public Shared Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Dim Fields As New CLS_Template_Field_Collection
            Dim Definitions As String(,) = {{"Cve_Ano", "NUMERO", "4"}, {"Cve_Mes", "NUMERO", "2"}, {"Cve_Cuenta", "TEXTO", "50"}, {"Cve_Depto", "TEXTO", "50"},
                                            {"Cargos", "DECIMAL", "18"}, {"Abonos", "DECIMAL", "18"}, {"Saldo", "DECIMAL", "18"}}
            For idx As Integer = 0 To Definitions.GetLength(0) - 1
                Fields.Add(New CLS_Template_Fields With {
                    .Coord_X = 5, .Coord_Y = 5 + 20 * idx, .TabIndex = 4 * idx,
                    .Description = Definitions(idx, 0), .FieldName = Definitions(idx, 0),
                    .FieldType = Definitions(idx, 1), .Length = CInt(Definitions(idx, 2)),
                    .isMandatory = idx < 3, .Letter = String.Empty, .Read_Only = False, .SectionType = "E"c, .Width = 112})
            Next
            Return Fields
        End Function

    End Class
End Namespace
