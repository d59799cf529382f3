Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Field lists of the signing-cycle books (document notes, scanned documents): each entry is
    ''' "name,description,type,length,base field,..." with these codes, turned into template fields
    ''' of the template types (the c_LITERAL_ values).
    ''' </summary>
    Public Module ModCicloFirmasTemplate
        Public Const NINGUNO As String = "0"
        Public Const ACTS As String = "10"
        Public Const c_Type_Bool_CHK As String = "1"
        Public Const c_Type_Numeric As String = "N"
        Public Const c_Type_Byte As String = "B"
        Public Const c_Type_SmallString As String = "S"
        Public Const c_Type_Date As String = "D"
        Public Const c_Type_Currency As String = "C"
        ''' <summary>Also stored as the field type itself.</summary>
        Public Const c_Type_BigString As String = "TEXTO"
        Public Const c_Type_Data_Entry As String = "E"
        Public Const c_Type_Data_Dinamic As String = "DIN"
        Public Const c_LITERAL_Numeric As String = "NUMERO"
        Public Const c_LITERAL_Byte As String = "NUMERO"
        Public Const c_LITERAL_SmallString As String = "TEXTO"
        Public Const c_LITERAL_Date As String = "FECHA"
        Public Const c_LITERAL_Currency As String = "DECIMAL"
        Public Const c_SYS_Cant_Identify_EntityObject As String = "No se pudo identificar el registro a guardar."
    End Module
End Namespace
