' Creates chart-of-accounts entries and fills in each account's position in an eight-level
' hierarchy. FillNivelesCuenta copies a parent account's level codes and texts into a child, then
' puts the child's own code in the slot for its level. The automatic creators follow the same
' path: start from the parent account's numeric code plus a document number, step upward until a
' code is free, and build a level-VII account. They take its description from the document's
' header row, save it with its parent, and write the new code back into that header. Three of the
' creators probe and extend HelperDataTable, so it must be loaded with existing codes under
' "Codigo_Cuenta" before they are called.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.TransactionLayer

Namespace eBook.BusinessLayer.DefaultBooks
Partial Public Class CLS_CuentaContableBAL
    Inherits CLS_BaseDefaultBook

    Private mDAL As CLS_CuentaContableDAL
    Private mDtCuentas As DataTable
    ''' <summary>
    ''' Fills Nivel1..Nivel8 and their texts for CuentaInfo. With a parent, all seven parent levels
    ''' are copied first, then the slot chosen by NivelSum is overwritten with the account's own
    ''' code and description. Example: parent has Nivel1="1000" and Nivel2="1100", and the child
    ''' "1101" has NivelSum NIVEL_SUBCTA_II; the child ends with Nivel1="1000", Nivel2="1100",
    ''' Nivel3="1101". If NivelSum matches no case, the account's own code lands in no level.
    ''' Without a parent, it becomes level 1 with IdCuentaPadre 0, and Nivel2..Nivel7 keep whatever
    ''' they held.
    ''' </summary>
    Public Sub FillNivelesCuenta(CuentaInfo As CLS_CuentaContableInfo, CuentaMayorInfo As CLS_CuentaContableInfo)
        Try
            ' This Nivel8 preset is overwritten in both branches below, except when the parent
            ' branch reaches NIVEL_SUBCTA_VII.
            CuentaInfo.Nivel8 = CuentaInfo.CveCtaContable
            CuentaInfo.TextoNivel8 = CuentaInfo.Descripcion
            CuentaInfo.IdCuentaPadre = 0
            If CuentaMayorInfo Is Nothing = False Then
                CuentaInfo.IdCuentaPadre = CuentaMayorInfo.Id
                CuentaInfo.Nivel8 = String.Empty
                CuentaInfo.TextoNivel8 = String.Empty
                CuentaInfo.Nivel1 = CuentaMayorInfo.Nivel1
                CuentaInfo.Nivel2 = CuentaMayorInfo.Nivel2
                CuentaInfo.Nivel3 = CuentaMayorInfo.Nivel3
                CuentaInfo.Nivel4 = CuentaMayorInfo.Nivel4
                CuentaInfo.Nivel5 = CuentaMayorInfo.Nivel5
                CuentaInfo.Nivel6 = CuentaMayorInfo.Nivel6
                CuentaInfo.Nivel7 = CuentaMayorInfo.Nivel7

                CuentaInfo.TextoNivel1 = CuentaMayorInfo.TextoNivel1
                CuentaInfo.TextoNivel2 = CuentaMayorInfo.TextoNivel2
                CuentaInfo.TextoNivel3 = CuentaMayorInfo.TextoNivel3
                CuentaInfo.TextoNivel4 = CuentaMayorInfo.TextoNivel4
                CuentaInfo.TextoNivel5 = CuentaMayorInfo.TextoNivel5
                CuentaInfo.TextoNivel6 = CuentaMayorInfo.TextoNivel6
                CuentaInfo.TextoNivel7 = CuentaMayorInfo.TextoNivel7

                ' Runs after the parent copy, so the account's own code replaces only the parent's
                ' value at its own level.
                Select Case CuentaInfo.NivelSum
                    Case ENIVELACCOUNTS.NIVEL_CTA
                        CuentaInfo.Nivel1 = CuentaInfo.CveCtaContable
                        CuentaInfo.TextoNivel1 = CuentaInfo.Descripcion
                    Case ENIVELACCOUNTS.NIVEL_SUBCTA_I
                        CuentaInfo.Nivel2 = CuentaInfo.CveCtaContable
                        CuentaInfo.TextoNivel2 = CuentaInfo.Descripcion
                    Case ENIVELACCOUNTS.NIVEL_SUBCTA_II
                        CuentaInfo.Nivel3 = CuentaInfo.CveCtaContable
                        CuentaInfo.TextoNivel3 = CuentaInfo.Descripcion
                    Case ENIVELACCOUNTS.NIVEL_SUBCTA_III
                        CuentaInfo.Nivel4 = CuentaInfo.CveCtaContable
                        CuentaInfo.TextoNivel4 = CuentaInfo.Descripcion
                    Case ENIVELACCOUNTS.NIVEL_SUBCTA_IV
                        CuentaInfo.Nivel5 = CuentaInfo.CveCtaContable
                        CuentaInfo.TextoNivel5 = CuentaInfo.Descripcion
                    Case ENIVELACCOUNTS.NIVEL_SUBCTA_V
                        CuentaInfo.Nivel6 = CuentaInfo.CveCtaContable
                        CuentaInfo.TextoNivel6 = CuentaInfo.Descripcion
                    Case ENIVELACCOUNTS.NIVEL_SUBCTA_VI
                        CuentaInfo.Nivel7 = CuentaInfo.CveCtaContable
                        CuentaInfo.TextoNivel7 = CuentaInfo.Descripcion
                    Case ENIVELACCOUNTS.NIVEL_SUBCTA_VII
                        CuentaInfo.Nivel8 = CuentaInfo.CveCtaContable
                        CuentaInfo.TextoNivel8 = CuentaInfo.Descripcion
                End Select
            Else
                ' A root account holds its own code at level 1 and never at level 8.
                CuentaInfo.Nivel1 = CuentaInfo.CveCtaContable
                CuentaInfo.TextoNivel1 = CuentaInfo.Descripcion
                CuentaInfo.Nivel8 = String.Empty
                CuentaInfo.TextoNivel8 = String.Empty
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Obtiene una lista de cuentas que se componen a partir de una cuenta de mayor 
    ''' </summary>
    Public Function ObtenerSubCuentasDeUnaCtaMayor(CveCtaMayor As String) As DataTable
        ' Works out the first free code under the parent before querying. That code is passed to
        ' the data layer together with the parent code.
        Try
            Dim CuentaReference As String = String.Empty
            ''Obtenemos la siguiente cuenta que no exista
            Dim CveCuentaNoExistente = obtieneSiguienteCtaDeMayor(CveCtaMayor)
            Return DAL.ObtenerSubCuentasDeUnaCtaMayor(CveCtaMayor, CveCuentaNoExistente)
        Catch ex As Exception
            Dim msgErr As String = String.Format("Error al obtener listado de cuentas de mayor: {0} ", ex.Message)
            Console.WriteLine(msgErr)
            Throw New Exception(msgErr)
        End Try
    End Function
    ''' <summary>
    ''' Looks up the parent account by code only to get its NivelSum, and the data layer then
    ''' computes the next code at that level. If the lookup finds nothing, reading NivelSum fails,
    ''' and the error is rethrown with the "Siguiente Cuenta" message.
    ''' </summary>
    Public Function obtieneSiguienteCtaDeMayor(CveCtaMayor As String) As String
        Dim NumNivel As Integer
        Dim Siguiente As String
        Try
            NumNivel = 0
            Siguiente = String.Empty
            Dim CuentaMayor As New CLS_CuentaContableInfo
            CuentaMayor = GetCuentaInfo(CveCtaMayor)
            NumNivel = CuentaMayor.NivelSum
            Siguiente = DAL.obtieneSiguienteCtaDeMayor(CveCtaMayor, NumNivel)
            Return Siguiente
        Catch ex As Exception
            Dim msgErr As String = String.Format("Error al Obtener Siguiente Cuenta: {0} ", ex.Message)
            Console.WriteLine(msgErr)
            Throw New Exception(msgErr)
        End Try

    End Function
    ''' <summary>
    ''' Creates a level-VII account for document Num_Doc under CveCtaMayorInfo and returns its code.
    ''' If the document's header row already has a Codigo_Cuenta, it returns a Spanish message
    ''' string instead, and nothing is saved. Callers therefore have to tell a code from that
    ''' message. Any failure is rethrown as a plain Exception that carries the original message.
    ''' </summary>
    Public Function AltaCuenta_Automatica(ByRef BookDataSet As CLS_BookDataset, CveCtaMayorInfo As CLS_CuentaContableInfo, Num_Doc As Integer, campoDescripcion1 As String, campoDescripcion2 As String, CategoriaCuenta As String, CodigoSAT As String) As String
        Dim CveCta As String = Nothing
        Dim Siguiente As String
        Dim CuentaNva As CLS_CuentaContableInfo
        Dim ExisteCuenta As Boolean
        Dim vFiltro As String
        Dim dr() As DataRow
        Dim drNew As DataRow
        Try
            ' The parent code must be numeric. Example: parent "10500000" with Num_Doc 25 gives
            ' the candidate "10500025". The conversion through Double drops any leading zeros.
            Siguiente = CStr(CDbl(CveCtaMayorInfo.CveCtaContable) + Num_Doc)
            If HelperDataTable Is Nothing Then
                Throw New Exception("No se indico dataTable con Cuentas Contables en Base")
            Else
                ExisteCuenta = True
                ' Tests only against HelperDataTable, not the database. If "10500025" and
                ' "10500026" are already listed, the loop stops at "10500027".
                Do While (ExisteCuenta)
                    If HelperDataTable.Select(String.Format("Codigo_Cuenta = '{0}'", Siguiente)).Length = 0 Then
                        ExisteCuenta = False
                    End If
                    If ExisteCuenta = True Then
                        Siguiente = CStr(CDbl(Siguiente) + 1)
                    Else
                        'Inicialmente la Creamos como mayor al N_De_Cta que NO existe
                        ExisteCuenta = False
                    End If
                Loop
            End If
            CuentaNva = New CLS_CuentaContableInfo
            CuentaNva.CveCtaContable = Siguiente
            ' The account type is the first digit of the code, so "10500027" gives type 1.
            CuentaNva.TipoCuenta = CShort(Mid(Siguiente, 1, 1))
            CuentaNva.NivelSum = CShort(ECuentaContableFields.NIVEL_SUBCTA_VII)
            CuentaNva.Descripcion = String.Empty
            CuentaNva.CveCtaEquivalencia = String.Empty
            CuentaNva.CategoriaCuenta = CategoriaCuenta
            CuentaNva.CodAgrupacionSAT = CodigoSAT

            If BookDataSet Is Nothing = False Then
                If BookDataSet.HeaderTable.Rows.Count > 0 Then
                    ' Finds the header row whose N_De_Documento equals the document number. When
                    ' no row matches, the description stays empty and no header is changed.
                    vFiltro = String.Format("N_De_Documento = '{0}'", Num_Doc)
                    dr = BookDataSet.HeaderTable.Select(vFiltro)
                    If dr IsNot Nothing AndAlso dr.Length > 0 Then
                        ' campoDescripcion2 is used only when the first field is blank after
                        ' trimming.
                        CuentaNva.Descripcion = dr(0)(campoDescripcion1).ToString.Trim()
                        If String.IsNullOrEmpty(CuentaNva.Descripcion.ToString.Trim()) Then
                            CuentaNva.Descripcion = dr(0)(campoDescripcion2).ToString.Trim()
                        End If
                        If String.IsNullOrEmpty(dr(0)("Codigo_Cuenta").ToString.Trim()) = True Then
                            ' Sets the header row in memory before Save. It reaches the database
                            ' only through BookDataSet.Update after the account has been saved.
                            dr(0)("Codigo_Cuenta") = CuentaNva.CveCtaContable
                        Else
                            CveCta = "Se quiere actualizar el registro, no es un alta"
                            Return CveCta
                        End If
                    End If
                End If
            End If

            Save(CuentaNva, CveCtaMayorInfo)
            ' Records the new code in HelperDataTable, so later calls in the same batch skip it
            ' without another query.
            drNew = HelperDataTable.NewRow()
            drNew("Codigo_Cuenta") = CuentaNva.CveCtaContable.ToString().Trim()
            HelperDataTable.Rows.Add(drNew)
            If BookDataSet Is Nothing = False Then BookDataSet.Update()
            CveCta = CuentaNva.CveCtaContable

        Catch ex As Exception
            Dim msgErr As String = String.Format("Error al generar Alta de Cuenta: {0} ", ex.Message)
            Console.WriteLine(msgErr)
            Throw New Exception(msgErr)
        End Try
        Return CveCta

    End Function
    ''' <summary>
    ''' Creates a level-VII account from the type code TipoAlta, taking the book and description
    ''' fields from the type. It reads the document header straight from the book, unlike the
    ''' HelperDataTable variants. It returns True on success and throws on any failure, including an
    ''' unknown TipoAlta or a missing header row.
    ''' </summary>
    Public Function AltaCuenta_Automatica2(TipoAlta As String, Num_Doc As Integer, CveCtaMayorInfo As CLS_CuentaContableInfo) As Boolean

        Dim tipoCta As String
        Dim CuentaNva As CLS_CuentaContableInfo
        Dim SiguienteCta As String
        Dim libro As String = String.Empty
        Dim camposcripcion1 As String = String.Empty
        Dim camposcripcion2 As String = String.Empty
        Dim ExisteCuentaBan As Boolean
        Dim CuentaBand As CLS_CuentaContableInfo
        SiguienteCta = String.Empty
        Try

            tipoCta = CStr(TipoAlta)

            ' Each recognized type picks the book that holds the document and two header columns
            ' for the description. The candidate code is always the parent code plus Num_Doc.
            Select Case tipoCta
                Case ECuentaContableFields.CUENTA_DEUDORA
                    libro = ELibros.CUENTA_CTAC
                    camposcripcion1 = EHearderFields.NCUENTA_CTAC
                    camposcripcion2 = EHearderFields.NOMBRE_CTAC
                    SiguienteCta = CStr(CDbl(CveCtaMayorInfo.CveCtaContable) + Num_Doc)
                Case ECuentaContableFields.CUENTA_ACREEDORA
                    libro = ELibros.PROVEEDORES
                    camposcripcion1 = EHearderFields.NOMBRE_PROVEEDOR
                    camposcripcion2 = EHearderFields.NOMBRE_PROVEEDOR
                    SiguienteCta = CStr(CDbl(CveCtaMayorInfo.CveCtaContable) + Num_Doc)
                Case ECuentaContableFields.CUENTA_PROVEEDOR_EXT
                    libro = ELibros.CLIENTES
                    camposcripcion1 = EHearderFields.NCUENTA_CTAC
                    camposcripcion2 = EHearderFields.NOMBRE_CTAC
                    SiguienteCta = CStr(CDbl(CveCtaMayorInfo.CveCtaContable) + Num_Doc)
                Case Else
                    Throw New Exception("No se puede decidir el tipo de cuenta")
            End Select
            ExisteCuentaBan = True
            ' Each candidate is checked through GetCuentaInfo, one lookup per code, and the first
            ' code that returns Nothing is kept.
            Do While (ExisteCuentaBan)
                CuentaBand = New CLS_CuentaContableInfo
                CuentaBand = GetCuentaInfo(SiguienteCta)
                If CuentaBand Is Nothing = False Then
                    SiguienteCta = CStr(CDbl(SiguienteCta) + 1)
                Else
                    ExisteCuentaBan = False
                End If
            Loop
            CuentaNva = New CLS_CuentaContableInfo
            CuentaNva.CveCtaContable = SiguienteCta
            CuentaNva.TipoCuenta = CShort(Mid(SiguienteCta, 1, 1))
            CuentaNva.NivelSum = CShort(ECuentaContableFields.NIVEL_SUBCTA_VII)
            CuentaNva.Descripcion = String.Empty
            CuentaNva.CveCtaEquivalencia = String.Empty
            ' Sets the account category from the type. CUENTA_PROVEEDOR_EXT is stored with the
            ' deudora category.
            Select Case TipoAlta
                Case ECuentaContableFields.CUENTA_DEUDORA
                    CuentaNva.CategoriaCuenta = ECuentaContableFields.CUENTA_DEUDORA
                Case ECuentaContableFields.CUENTA_ACREEDORA
                    CuentaNva.CategoriaCuenta = ECuentaContableFields.CATEGORIA_ACREEDORA
                Case ECuentaContableFields.CUENTA_PROVEEDOR_EXT
                    CuentaNva.CategoriaCuenta = ECuentaContableFields.CUENTA_DEUDORA
                Case Else
                    CuentaNva.CategoriaCuenta = ECuentaContableFields.CATEGORIA_ACREEDORA
            End Select

            ' Loads the book definition by name, then opens document Num_Doc in it. After
            ' SetNumDocto, the first row of dtEnc is treated as the document header.
            Dim book As CLS_BookInfo = New CLS_Book() With {
                .ConnectionString = ConnectionString
                }.GetBook(libro)
            Dim clsBookDoc As CLS_Book_Document
            clsBookDoc = New CLS_Book_Document(book, ConnectionString)
            clsBookDoc.SetNumDocto(Num_Doc)
            If clsBookDoc.dtEnc.Rows.Count > 0 Then
                CuentaNva.Descripcion = clsBookDoc.dtEnc.Rows(0)(camposcripcion1).ToString.Trim()
                If CuentaNva.Descripcion.ToString.Trim() = String.Empty Then
                    CuentaNva.Descripcion = clsBookDoc.dtEnc.Rows(0)(camposcripcion2).ToString.Trim()
                End If

                ' Keeps only the first 50 characters. Example: a 63-character name has 13
                ' characters removed from index 50.
                If CuentaNva.Descripcion.Length > 50 Then
                    CuentaNva.Descripcion = CuentaNva.Descripcion.Remove(50, (CuentaNva.Descripcion.Length - 50))
                End If

            Else
                ' Thrown before Save, so no account is created for a document without a header.
                Throw New Exception("No se encontro el encabezado del documento")
            End If


            ' The account is saved before the header is updated. This overwrites any Codigo_Cuenta
            ' the header already held, and then the document is saved.
            Save(CuentaNva, CveCtaMayorInfo)
            clsBookDoc.dtEnc.Rows(0)("Codigo_Cuenta") = SiguienteCta
            clsBookDoc.Save()

            Return True

        Catch ex As Exception
            Dim msgErr As String = String.Format("Error al generar Alta de Cuenta: {0} ", ex.Message)
            Console.WriteLine(msgErr)
            Throw New Exception(msgErr)
        End Try

    End Function
    ''' <summary>
    ''' Works like AltaCuenta_Automatica but fills the header's Codigo_Cuenta_Dolares and sets no
    ''' SAT grouping code. Codes are still probed and recorded under Codigo_Cuenta in
    ''' HelperDataTable, so dollar accounts share the same code sequence.
    ''' </summary>
    Public Function GSM_AltaCuenta_Automatica_Dolares(ByRef BookDataSet As CLS_BookDataset, CveCtaMayorInfo As CLS_CuentaContableInfo, Num_Doc As Integer, campoDescripcion1 As String, campoDescripcion2 As String, CategoriaCuenta As String) As String
        Dim CveCta As String = Nothing
        Dim Siguiente As String
        Dim CuentaNva As CLS_CuentaContableInfo
        Dim ExisteCuenta As Boolean
        Dim vFiltro As String
        Dim dr() As DataRow
        Dim drNew As DataRow
        Try
            Siguiente = CStr(CDbl(CveCtaMayorInfo.CveCtaContable) + Num_Doc)
            If HelperDataTable Is Nothing Then
                Throw New Exception("No se indico dataTable con Cuentas Contables en Base")
            Else
                ExisteCuenta = True
                Do While (ExisteCuenta)
                    If HelperDataTable.Select(String.Format("Codigo_Cuenta = '{0}'", Siguiente)).Length = 0 Then
                        ExisteCuenta = False
                    End If
                    If ExisteCuenta = True Then
                        Siguiente = CStr(CDbl(Siguiente) + 1)
                    Else
                        'Inicialmente la Creamos como mayor al N_De_Cta que NO existe
                        ExisteCuenta = False
                    End If
                Loop
            End If
            CuentaNva = New CLS_CuentaContableInfo
            CuentaNva.CveCtaContable = Siguiente
            CuentaNva.TipoCuenta = CShort(Mid(Siguiente, 1, 1))
            CuentaNva.NivelSum = CShort(ECuentaContableFields.NIVEL_SUBCTA_VII)
            CuentaNva.Descripcion = String.Empty
            CuentaNva.CveCtaEquivalencia = String.Empty
            CuentaNva.CategoriaCuenta = CategoriaCuenta
            If BookDataSet Is Nothing = False Then
                If BookDataSet.HeaderTable.Rows.Count > 0 Then
                    vFiltro = String.Format("N_De_Documento = '{0}'", Num_Doc)
                    dr = BookDataSet.HeaderTable.Select(vFiltro)
                    If dr IsNot Nothing AndAlso dr.Length > 0 Then
                        CuentaNva.Descripcion = dr(0)(campoDescripcion1).ToString.Trim()
                        If String.IsNullOrEmpty(CuentaNva.Descripcion.ToString.Trim()) Then
                            CuentaNva.Descripcion = dr(0)(campoDescripcion2).ToString.Trim()
                        End If
                        ' An existing dollar account on the header returns the message string, and
                        ' no account is created.
                        If String.IsNullOrEmpty(dr(0)("Codigo_Cuenta_Dolares").ToString.Trim()) = True Then
                            dr(0)("Codigo_Cuenta_Dolares") = CuentaNva.CveCtaContable
                        Else
                            CveCta = "Se quiere actualizar el registro, no es un alta"
                            Return CveCta
                        End If
                    End If
                End If
            End If
            ' The suffix is added after the header lookup. Without a BookDataSet or a matching
            ' row, the description is just "(DLLS)".
            CuentaNva.Descripcion = CuentaNva.Descripcion + "(DLLS)"
            Save(CuentaNva, CveCtaMayorInfo)
            drNew = HelperDataTable.NewRow()
            drNew("Codigo_Cuenta") = CuentaNva.CveCtaContable.ToString().Trim()
            HelperDataTable.Rows.Add(drNew)
            ' Persists the Codigo_Cuenta_Dolares value set on the header row above.
            If BookDataSet Is Nothing = False Then BookDataSet.Update()
            CveCta = CuentaNva.CveCtaContable

        Catch ex As Exception
            Dim msgErr As String = String.Format("Error al generar Alta de Cuenta: {0} ", ex.Message)
            Console.WriteLine(msgErr)
            Throw New Exception(msgErr)
        End Try
        Return CveCta

    End Function
    ''' <summary>
    ''' Works like the dollar variant, but the target column is Codigo_Cta_Complementaria and
    ''' "(Ctas. Compl.)" is appended to the description. Codes come from the same Codigo_Cuenta
    ''' sequence in HelperDataTable.
    ''' </summary>
    Public Function GSM_AltaCuenta_Automatica_CtaComplementaria(ByRef BookDataSet As CLS_BookDataset, CveCtaMayorInfo As CLS_CuentaContableInfo, Num_Doc As Integer, campoDescripcion1 As String, campoDescripcion2 As String, CategoriaCuenta As String) As String
        Dim CveCta As String = Nothing
        Dim Siguiente As String
        Dim CuentaNva As CLS_CuentaContableInfo
        Dim ExisteCuenta As Boolean
        Dim vFiltro As String
        Dim dr() As DataRow
        Dim drNew As DataRow
        Try
            Siguiente = CStr(CDbl(CveCtaMayorInfo.CveCtaContable) + Num_Doc)
            If HelperDataTable Is Nothing Then
                Throw New Exception("No se indico dataTable con Cuentas Contables en Base")
            Else
                ExisteCuenta = True
                Do While (ExisteCuenta)
                    If HelperDataTable.Select(String.Format("Codigo_Cuenta = '{0}'", Siguiente)).Length = 0 Then
                        ExisteCuenta = False
                    End If
                    If ExisteCuenta = True Then
                        Siguiente = CStr(CDbl(Siguiente) + 1)
                    Else
                        'Inicialmente la Creamos como mayor al N_De_Cta que NO existe
                        ExisteCuenta = False
                    End If
                Loop
            End If
            CuentaNva = New CLS_CuentaContableInfo
            CuentaNva.CveCtaContable = Siguiente
            CuentaNva.TipoCuenta = CShort(Mid(Siguiente, 1, 1))
            CuentaNva.NivelSum = CShort(ECuentaContableFields.NIVEL_SUBCTA_VII)
            CuentaNva.Descripcion = String.Empty
            CuentaNva.CveCtaEquivalencia = String.Empty
            CuentaNva.CategoriaCuenta = CategoriaCuenta
            If BookDataSet Is Nothing = False Then
                If BookDataSet.HeaderTable.Rows.Count > 0 Then
                    vFiltro = String.Format("N_De_Documento = '{0}'", Num_Doc)
                    dr = BookDataSet.HeaderTable.Select(vFiltro)
                    If dr IsNot Nothing AndAlso dr.Length > 0 Then
                        CuentaNva.Descripcion = dr(0)(campoDescripcion1).ToString.Trim()
                        If String.IsNullOrEmpty(CuentaNva.Descripcion.ToString.Trim()) Then
                            CuentaNva.Descripcion = dr(0)(campoDescripcion2).ToString.Trim()
                        End If
                        ' A header that already has a complementary account returns the message
                        ' string without saving anything.
                        If String.IsNullOrEmpty(dr(0)("Codigo_Cta_Complementaria").ToString.Trim()) = True Then
                            dr(0)("Codigo_Cta_Complementaria") = CuentaNva.CveCtaContable
                        Else
                            CveCta = "Se quiere actualizar el registro, no es un alta"
                            Return CveCta
                        End If
                    End If
                End If
            End If
            CuentaNva.Descripcion = CuentaNva.Descripcion + "(Ctas. Compl.)"
            Save(CuentaNva, CveCtaMayorInfo)
            drNew = HelperDataTable.NewRow()
            drNew("Codigo_Cuenta") = CuentaNva.CveCtaContable.ToString().Trim()
            HelperDataTable.Rows.Add(drNew)
            ' Persists the Codigo_Cta_Complementaria value set on the header row above.
            If BookDataSet Is Nothing = False Then BookDataSet.Update()
            CveCta = CuentaNva.CveCtaContable

        Catch ex As Exception
            Dim msgErr As String = String.Format("Error al generar Alta de Cuenta: {0} ", ex.Message)
            Console.WriteLine(msgErr)
            Throw New Exception(msgErr)
        End Try
        Return CveCta

    End Function
    ''' <summary>
    ''' Passes the client folio list and the parent account to the data layer, and returns its
    ''' result unchanged. Failures are rethrown with their message wrapped.
    ''' </summary>
    Public Function AltaCuentaBySCR(FoliosClientes As String, CuentaMayor As String) As Boolean
        Try
            Dim res As Boolean
            res = DAL.AltaCuentaBySCR(FoliosClientes, CuentaMayor)

            Return res
        Catch ex As Exception
            Dim msgErr As String = String.Format("Error al Obtener Siguiente Cuenta: {0} ", ex.Message)
            Console.WriteLine(msgErr)
            Throw New Exception(msgErr)
        End Try
    End Function
    ''' <summary>
    ''' Returns the chosen Fields of the accounts from the data layer. With the default empty
    ''' Filters, the value is passed on as is.
    ''' </summary>
    Public Function GetCuentasContablesExt(Fields As String, Optional Filters As String = "") As DataTable
        Try
            Dim tbl As DataTable = DAL.GetCuentasContablesExt(Fields, Filters)
            Return tbl
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener la lista de cuentas contables . {0}", ex.Message))
        End Try
    End Function
End Class
End Namespace
