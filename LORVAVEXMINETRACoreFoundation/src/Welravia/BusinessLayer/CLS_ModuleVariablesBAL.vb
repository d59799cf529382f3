Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.DataLayer

Namespace Welravia.BusinessLayer
    ''' <summary>
    ''' Clase que sirve para agregar, modificar, eliminar y realizar busquedas sobre
    ''' un repositorio de variables ya sea de sistema o definidas por una organización
    ''' </summary>
    Public Class CLS_ModuleVariablesBAL
        ''' <summary>
        ''' The connection string is held here and copied to the data layer on each set. The data
        ''' layer is created with the field, before any connection string is given.
        ''' </summary>
        Private _ConnectionString As String
        Private ObjDataLayer As New CLS_ModuleVariablesDAL


#Region "Propiedades"

        ''' <summary>
        ''' The getter returns the copy held in this class, not a value read back from the data
        ''' layer.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return Me._ConnectionString
            End Get
            Set(ByVal value As String)
                Me._ConnectionString = value
                If Me.ObjDataLayer IsNot Nothing Then
                    Me.ObjDataLayer.ConnectionString = Me._ConnectionString
                End If
            End Set
        End Property

#End Region
#Region "Métodos"

        ''' <summary>
        ''' Agrega una nueva variable de módulo a la base de datos
        ''' </summary>
        ''' <param name="ModuleVariablesInfo">Información de la variable</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Insert(ByVal ModuleVariablesInfo As CLS_ModuleVariablesInfo) As Integer
            ' The returned integer comes straight from the data layer, and nothing here checks it.
            Return Me.ObjDataLayer.Insert(ModuleVariablesInfo)
        End Function

        ''' <summary>
        ''' Actualiza la información de una variable de módulo en la base de datos
        ''' </summary>
        ''' <param name="ModuleVariablesInfo">Información de la variable de módulo</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Update(ByVal ModuleVariablesInfo As CLS_ModuleVariablesInfo) As Integer
            Return Me.ObjDataLayer.Update(ModuleVariablesInfo)
        End Function

        ''' <summary>
        ''' Elimina una variable de módulo de la base de datos
        ''' </summary>
        ''' <param name="ModuleVariablesInfo">Variable de módulo o sistema a eliminar</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Delete(ByVal ModuleVariablesInfo As CLS_ModuleVariablesInfo) As Integer
            Return Me.ObjDataLayer.Delete(ModuleVariablesInfo)
        End Function

        ''' <summary>
        ''' Realiza busquedas de variables de sistema con los criterios de información contenidos en el objeto
        ''' cualquier criterio de la clase qe no contenga vasio se tomará en cuenta para la búsqueda
        ''' </summary>
        ''' <param name="Var"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function findBy(ByVal Var As CLS_ModuleVariablesInfo) As CLS_ModuleVariablesInfo()
            ' Returns an array, unlike the lists returned by the other FindBy methods in this
            ' layer.
            Return Me.ObjDataLayer.findBy(Var)
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return Me.ObjDataLayer.GetSimpleHelpTable()
        End Function

        ''' <summary>
        ''' This overload narrows the help table to one option type.
        ''' </summary>
        Public Function GetSimpleHelpTable(ByVal OptionType As String) As DataTable
            Return Me.ObjDataLayer.GetSimpleHelpTable(OptionType)
        End Function


#End Region


    End Class
End Namespace
