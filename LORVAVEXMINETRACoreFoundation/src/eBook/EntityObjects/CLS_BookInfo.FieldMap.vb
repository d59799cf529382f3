Namespace eBook.EntityObjects
    Partial Public Class CLS_BookInfo
        ''' <summary>
        ''' Valor de CL_LIBROS.EsMensual para un libro mensual.
        ''' </summary>
        Public Const YES As String = "Y"

        ''' <summary>
        ''' Reads every row and column of CL_LIBROS with no filter or ORDER BY, so row order is
        ''' whatever SQL Server returns.
        ''' </summary>
        Public Const SELECT_ALL As String = "SELECT * FROM CL_LIBROS"

        ''' <summary>
        ''' Columnas de la tabla CL_LIBROS.
        ''' </summary>
        Public Class FieldMap
            ''' <summary>
            ''' The constant names are English and the values are the Spanish column names. For
            ''' example, Name maps to "Nombre" and CreateDate to "FechaCreacion", so queries must
            ''' use the constant's value.
            ''' </summary>
            Public Const Id As String = "Id"
            Public Const Name As String = "Nombre"
            Public Const Description As String = "Descripcion"
            Public Const TemplateId As String = "ConfPlantillasId"
            Public Const CreateDate As String = "FechaCreacion"
            Public Const CloseDate As String = "FechaCierre"
            Public Const InitialFolio As String = "FolioInicial"
            ''' <summary>
            ''' FolioActual keeps the column's own name as its constant name, while its pair
            ''' InitialFolio is translated.
            ''' </summary>
            Public Const FolioActual As String = "FolioActual"
            Public Const Status As String = "Status"
            Public Const LastUser As String = "UltimoUsuario"
            Public Const LastModification As String = "FechaUltimaModificacion"
            ''' <summary>
            ''' Report1 maps to "ReporteFinal", not to a numbered column.
            ''' </summary>
            Public Const Report1 As String = "ReporteFinal"
            Public Const Position As String = "Posicion"
            ''' <summary>
            ''' A monthly book is recognised when this text column equals the YES constant above.
            ''' </summary>
            Public Const IsMonthlyBook As String = "EsMensual"
            Public Const IntermediateReport As String = "ReporteIntermedio"
            ''' <summary>
            ''' This process and parameter group uses the same text for both the constant name and
            ''' the column name.
            ''' </summary>
            Public Const OptionalProcess As String = "OptionalProcess"
            Public Const OptionalParameters As String = "OptionalParameters"
            Public Const MandatoryProcess As String = "MandatoryProcess"
            Public Const MandatoryParameters As String = "MandatoryParameters"
            Public Const IsVirtualBook As String = "EsVirtual"
            Public Const IsWorkSpace As String = "EsAreaDeTrabajo"
            Public Const IsInternalBook As String = "EsLibroInterno"
            Public Const IsExcelBook As String = "EsLibroExcel"
            ''' <summary>
            ''' PartialName1 through PartialName5 map one-to-one, by number, to Parcial1 through
            ''' Parcial5.
            ''' </summary>
            Public Const PartialName1 As String = "Parcial1"
            Public Const PartialName2 As String = "Parcial2"
            Public Const PartialName3 As String = "Parcial3"
            Public Const PartialName4 As String = "Parcial4"
            Public Const PartialName5 As String = "Parcial5"
            Public Const TaskList1 As String = "ListaTareas1"
            Public Const TaskList2 As String = "ListaTareas2"
            Public Const Folder As String = "Carpeta"
            Public Const IsForModule As String = "EsForModule"
            Public Const ModuleName As String = "ModuleName"
            Public Const IdObjetoObligatorio As String = "IdObjetoObligatorio"
            ''' <summary>
            ''' These two constants are the names of columns in CL_LIBROS.
            ''' </summary>
            Public Const HeaderTableName As String = "TablaEncabezado"
            Public Const DetailTableName As String = "TablaDetalle"
        End Class
    End Class
End Namespace
