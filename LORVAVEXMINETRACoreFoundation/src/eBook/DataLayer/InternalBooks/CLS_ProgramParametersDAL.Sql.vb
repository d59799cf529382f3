Namespace eBook.DataLayer.InternalBooks
    ' Statements over the header table of the ProgramParameters book ({0} is the table).
    Partial Public Class CLS_ProgramParametersDAL
        ''' <summary>
        ''' {1} is spliced in without quotes, so the caller must pass a numeric id; the table name
        ''' in {0} is likewise inserted as plain text.
        ''' </summary>
        Private Const GET_SQL_ENTITY As String = "SELECT * FROM {0} WHERE _Id = {1}"
        ''' <summary>
        ''' Name is wrapped in single quotes while ProcedureId is not, so {1} must be text and {2} a
        ''' number.
        ''' </summary>
        Private Const GET_SQL_ENTITY_BY_FILEDS As String = "SELECT * FROM {0} WHERE Name = '{1}' AND ProcedureId = {2}"
        Private Const GET_SQL_ENTITIES As String = "SELECT * FROM {0} ORDER BY ProcedureId, Name"
        ''' <summary>The parameters of one procedure ({1}).</summary>
        Private Const GET_SQL_ENTITIES_LIST As String = "SELECT * FROM {0} WHERE ProcedureId = {1} ORDER BY _Id"
        ''' <summary>
        ''' The delete and the count run as one batch, so the scalar read back is the number of rows
        ''' removed, 0 when no row had that _Id.
        ''' </summary>
        Private Const DELETE_SQL_ENTITY As String = "DELETE FROM {0} WHERE _Id = {1}; SELECT @@ROWCOUNT"
        ''' <summary>
        ''' The aliases Id and Descripcion give the columns the names the help lists read.
        ''' </summary>
        Private Const GET_SQL_SIMPLEENTITIES As String = "SELECT _Id AS Id, Name, Des_Description AS Descripcion FROM {0} ORDER BY Name"
        Private Const MSG_INVALID_BOOK As String = "No se encuentra la tabla del libro {0}."
    End Class
End Namespace
