' Keeps one branch record as a business object with seventeen properties that mirror a data-layer
' branch object, and describes the form template and book structure used for branch entries. Data
' comes in through a constructor that hands a data-layer object to GetData, which keeps that
' object and copies its values into the backing fields. Callers then edit through the properties,
' and Save copies the values back onto the same kept object before inserting or updating it.
' SucursalFieldCollection builds the field layout without needing an instance, and
' GetSucursalBookStructure wraps that layout with book metadata. Each of these four methods
' reports a failure by writing a message to the console and throwing a new exception that carries
' that text.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports System.Math
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' Holds the branch values in its own backing fields rather than reading them live from the
    ''' data-layer object. Changes made through the properties reach that object only when Save
    ''' copies them across.
    ''' </summary>
    Public Class Sucursal
        Inherits CLS_BaseDefaultBook

        ''' <summary>
        ''' Book identifier shared by the book info, the template description and Book_Name, which
        ''' each repeat the same literal rather than reading this constant.
        ''' </summary>
        Public Const BookName As String = "eSucurOrders"
        ''' <summary>
        ''' The data-layer object that GetData loaded from, or that Save created. Save writes into
        ''' this same reference, so an instance built from a loaded branch updates that object
        ''' instead of a fresh one.
        ''' </summary>
        Protected SucursalCfg As DataLayer.DefaultBooks.Sucursal
        ''' <summary>
        ''' Zero, the Integer default, marks a branch that Save must insert. Any other value makes
        ''' Save call Update.
        ''' </summary>
        Protected m_Id As Integer
        ''' <summary>
        ''' The string fields start as String.Empty, so a branch built with the parameterless
        ''' constructor returns empty strings from its properties rather than Nothing, and Save
        ''' copies those empty strings onto the data-layer object.
        ''' </summary>
        Protected m_RFC As String = String.Empty
        Protected m_Nombre As String = String.Empty
        Protected m_Calle As String = String.Empty
        Protected m_NoExterior As String = String.Empty
        Protected m_NoInterior As String = String.Empty
        Protected m_Referencia As String = String.Empty
        Protected m_Colonia As String = String.Empty
        Protected m_Localidad As String = String.Empty
        Protected m_Municipio As String = String.Empty
        Protected m_IdEstado As Integer
        Protected m_Estado As String = String.Empty
        Protected m_Pais As String = String.Empty
        Protected m_Telefono As String = String.Empty
        Protected m_Telefono2 As String = String.Empty
        Protected m_Fax As String = String.Empty
        Protected m_Email As String = String.Empty

        ''' <summary>
        ''' Same literal that GetSucursalBookStructure assigns as the template version.
        ''' </summary>
        Public Const TemplateVersion As String = "3.6.6.8"

        ''' <summary>
        ''' Inicializa la instancia de la clase Sucursal.
        ''' </summary>
        Public Sub New()
            ' Leaves SucursalCfg as Nothing and Id as 0, so the first Save creates a data-layer
            ' object and inserts it.
            MyBase.New()

        End Sub    'New

        ''' <summary>
        ''' Inicializa la instancia de la clase Sucursal.
        ''' </summary>
        Public Sub New(ByVal Id As Integer)
            ' Builds a data-layer branch from the Id and passes it to GetData, so the properties
            ' take whatever values that object holds once it is constructed. The base class's
            ' parameterless constructor runs implicitly first.
            GetData(New DataLayer.DefaultBooks.Sucursal(Id))

        End Sub    'New

        ''' <summary>
        ''' Inicializa la instancia de la clase Sucursal.
        ''' </summary>
        Public Sub New(ByVal Sucursal As DataLayer.DefaultBooks.Sucursal)
            ' Passing Nothing here makes GetData throw its wrapped exception, so no instance is
            ' returned.
            GetData(Sucursal)
        End Sub    'New

        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal value As Integer)
                m_Id = value
            End Set
        End Property

        Public Property RFC() As String
            Get
                Return m_RFC
            End Get
            Set(ByVal value As String)
                m_RFC = value
            End Set
        End Property

        Public Property Nombre() As String
            Get
                Return m_Nombre
            End Get
            Set(ByVal value As String)
                m_Nombre = value
            End Set
        End Property

        Public Property Calle() As String
            Get
                Return m_Calle
            End Get
            Set(ByVal value As String)
                m_Calle = value
            End Set
        End Property

        Public Property NoExterior() As String
            Get
                Return m_NoExterior
            End Get
            Set(ByVal value As String)
                m_NoExterior = value
            End Set
        End Property

        Public Property NoInterior() As String
            Get
                Return m_NoInterior
            End Get
            Set(ByVal value As String)
                m_NoInterior = value
            End Set
        End Property

        Public Property Referencia() As String
            Get
                Return m_Referencia
            End Get
            Set(ByVal value As String)
                m_Referencia = value
            End Set
        End Property

        Public Property Colonia() As String
            Get
                Return m_Colonia
            End Get
            Set(ByVal value As String)
                m_Colonia = value
            End Set
        End Property

        Public Property Localidad() As String
            Get
                Return m_Localidad
            End Get
            Set(ByVal value As String)
                m_Localidad = value
            End Set
        End Property
        Public Property Municipio() As String
            Get
                Return m_Municipio
            End Get
            Set(ByVal value As String)
                m_Municipio = value
            End Set
        End Property
        ''' <summary>
        ''' IdEstado and Estado are kept and copied separately, and nothing here keeps the numeric
        ''' state id and the state text consistent with each other.
        ''' </summary>
        Public Property IdEstado() As Integer
            Get
                Return m_IdEstado
            End Get
            Set(ByVal value As Integer)
                m_IdEstado = value
            End Set
        End Property
        Public Property Estado() As String
            Get
                Return m_Estado
            End Get
            Set(ByVal value As String)
                m_Estado = value
            End Set
        End Property
        Public Property Pais() As String
            Get
                Return m_Pais
            End Get
            Set(ByVal value As String)
                m_Pais = value
            End Set
        End Property
        Public Property Telefono() As String
            Get
                Return m_Telefono
            End Get
            Set(ByVal value As String)
                m_Telefono = value
            End Set
        End Property
        Public Property Telefono2() As String
            Get
                Return m_Telefono2
            End Get
            Set(ByVal value As String)
                m_Telefono2 = value
            End Set
        End Property
        Public Property Fax() As String
            Get
                Return m_Fax
            End Get
            Set(ByVal value As String)
                m_Fax = value
            End Set
        End Property
        Public Property Email() As String
            Get
                Return m_Email
            End Get
            Set(ByVal value As String)
                m_Email = value
            End Set
        End Property


        ''' <summary>
        ''' Obtiene los datos de la sucursal a utilizar
        ''' </summary>
        Protected Overridable Sub GetData(ByVal Sucursal As DataLayer.DefaultBooks.Sucursal)

            ' The null check sits inside the Try, so even the missing-argument error leaves
            ' through the Catch below with its message prefixed.
            Try
                If Sucursal Is Nothing Then
                    Throw New Exception("La clase Sucursal es un argumento requerido.")
                End If
                With Me
                    ' Keeping the reference is what lets Save later write changes back into this
                    ' same object.
                    .SucursalCfg = Sucursal
                    ' Inside this inner With, a leading dot reads from SucursalCfg, while each Me
                    ' target writes through this instance's property setters.
                    With SucursalCfg
                        Me.Calle = .Calle
                        Me.Colonia = .Colonia
                        Me.Email = .Email
                        Me.Estado = .Estado
                        Me.Fax = .Fax
                        Me.Id = .Id
                        Me.IdEstado = .IdEstado
                        Me.Localidad = .Localidad
                        Me.Municipio = .Municipio
                        Me.NoExterior = .NoExterior
                        Me.NoInterior = .NoInterior
                        Me.Nombre = .Nombre
                        Me.Pais = .Pais
                        Me.Referencia = .Referencia
                        Me.RFC = .RFC
                        Me.Telefono = .Telefono
                        Me.Telefono2 = .Telefono2
                    End With
                End With

            Catch ex As Exception
                ' The rethrown exception carries only the combined text, not the original
                ' exception. For example, a Nothing argument surfaces as the fixed prefix followed
                ' by "La clase Sucursal es un argumento requerido."
                Dim Msg As String
                Msg = "Error al obtener los datos del Puesto; " & ex.Message
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Sub     'GetData

        ''' <summary>
        ''' Guarda los datos de la sucursal en la base de datos.
        ''' </summary>
        Public Overridable Function Save() As Integer
            ' Any failure in Insert or Update, or in copying the values, is caught below and
            ' rethrown with the same prefix that GetData uses.
            Try
                ' A branch built from a data-layer object reuses that object here, so any of its
                ' state that this class does not copy stays as it was. A branch built with the
                ' parameterless constructor gets a new, empty data-layer object.
                If SucursalCfg Is Nothing Then
                    With Me
                        .SucursalCfg = New DataLayer.DefaultBooks.Sucursal
                    End With
                End If
                Dim _Sucursal As DataLayer.DefaultBooks.Sucursal
                With SucursalCfg
                    ' _Sucursal is the same reference as SucursalCfg, so every assignment below
                    ' changes the kept object itself.
                    _Sucursal = SucursalCfg
                    _Sucursal.Calle = Me.Calle
                    _Sucursal.Colonia = Me.Colonia
                    _Sucursal.Email = Me.Email
                    _Sucursal.Estado = Me.Estado
                    _Sucursal.Fax = Me.Fax
                    _Sucursal.Id = Me.Id
                    _Sucursal.IdEstado = Me.IdEstado
                    _Sucursal.Localidad = Me.Localidad
                    _Sucursal.Municipio = Me.Municipio
                    _Sucursal.NoExterior = Me.NoExterior
                    _Sucursal.NoInterior = Me.NoInterior
                    _Sucursal.Nombre = Me.Nombre
                    _Sucursal.Pais = Me.Pais
                    _Sucursal.Referencia = Me.Referencia
                    _Sucursal.RFC = Me.RFC
                    _Sucursal.Telefono = Me.Telefono
                    _Sucursal.Telefono2 = Me.Telefono2
                    ' Id zero means the branch has not been stored yet, so it is inserted and takes
                    ' the new record's Id, which a later Save updates. Any other value updates the
                    ' row with that Id. Save returns whatever Insert or Update returns.
                    If Id = 0 Then
                        Id = _Sucursal.Insert
                        Return Id

                    Else
                        Return _Sucursal.Update
                    End If
                End With

            Catch ex As Exception
                Dim Msg As String
                Msg = "Error al obtener los datos del Puesto; " & ex.Message
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function     'Save
        ''' <summary>
        ''' Shared, so the layout can be built without a branch instance. Inside the function, the
        ''' bare name SucursalFieldCollection refers to the function's return variable, which is why
        ''' Add can be called on it.
        ''' </summary>
        Public Shared Function SucursalFieldCollection() As CLS_Template_Field_Collection
            Try
                ' Fields are added in the order they appear here, which is also ascending TabIndex
                ' order, from 4 for Nombre up to 68 for CP.
                SucursalFieldCollection = New CLS_Template_Field_Collection

                Dim TemplateFields As CLS_Template_Fields

                '------------------- Nombre -------------------------------
                TemplateFields = New CLS_Template_Fields
                With TemplateFields
                    ' Entries sit on a grid of three columns at X 5, 205 and 405, with rows at Y
                    ' 25, 65, 85, 105, 125, 145 and 165. For example, the row at Y 65 holds Calle,
                    ' No. Exterior and No. Interior from left to right.
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Sucursal"
                    .Documentation = ""
                    ' Each text field takes its name from the data-layer class's field constant,
                    ' converted to text and trimmed, so the template names line up with whatever
                    ' those constants hold.
                    .FieldName = DataLayer.DefaultBooks.Sucursal.NameField.ToString.Trim
                    .FieldType = "cTexto"
                    .isMandatory = True
                    .Length = 200
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                    ' Only this entry sets a Width. At 400 it spans the first two column positions
                    ' of the grid.
                    .Width = 400
                End With
                SucursalFieldCollection.Add(TemplateFields)

                '------------------- Street -------------------------------
                TemplateFields = New CLS_Template_Fields
                With TemplateFields
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Calle"
                    .Documentation = ""
                    .FieldName = DataLayer.DefaultBooks.Sucursal.StreetField.ToString.Trim
                    .FieldType = "cTexto"
                    .isMandatory = True
                    .Length = 200
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Calle, Nombre, Colonia, Municipio, Estado and IdEstado are marked mandatory.
                    ' Every other entry is optional.
                    .TabIndex = 12
                End With
                SucursalFieldCollection.Add(TemplateFields)

                '------------------- OutsideNum -------------------------------
                TemplateFields = New CLS_Template_Fields
                With TemplateFields
                    .Coord_X = 205
                    .Coord_Y = 65
                    .Description = "No. Exterior"
                    .Documentation = ""
                    .FieldName = DataLayer.DefaultBooks.Sucursal.OutsideNumField.ToString.Trim
                    .FieldType = "cTexto"
                    .isMandatory = False
                    ' Length gives the text limit per entry: 200 for names, streets, locality,
                    ' city and email, 100 for Colonia, 50 for phones and fax, and 20 for the two
                    ' street numbers.
                    .Length = 20
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                End With
                SucursalFieldCollection.Add(TemplateFields)

                '------------------- InsideNum -------------------------------
                TemplateFields = New CLS_Template_Fields
                With TemplateFields
                    .Coord_X = 405
                    .Coord_Y = 65
                    .Description = "No. Interior"
                    .Documentation = ""
                    .FieldName = DataLayer.DefaultBooks.Sucursal.InsideNumField.ToString.Trim
                    .FieldType = "cTexto"
                    .isMandatory = False
                    .Length = 20
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                End With
                SucursalFieldCollection.Add(TemplateFields)

                '------------------- District (Suburb) -------------------------------
                TemplateFields = New CLS_Template_Fields
                With TemplateFields
                    .Coord_X = 205
                    .Coord_Y = 85
                    .Description = "Colonia"
                    .Documentation = ""
                    .FieldName = DataLayer.DefaultBooks.Sucursal.DistrictField.ToString.Trim
                    .FieldType = "cTexto"
                    .isMandatory = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 28
                End With
                SucursalFieldCollection.Add(TemplateFields)

                '------------------- locality -------------------------------
                TemplateFields = New CLS_Template_Fields
                With TemplateFields
                    .Coord_X = 405
                    .Coord_Y = 85
                    .Description = "Localidad"
                    .Documentation = ""
                    .FieldName = DataLayer.DefaultBooks.Sucursal.LocalityField.ToString.Trim
                    .FieldType = "cTexto"
                    .isMandatory = False
                    .Length = 200
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 32
                End With
                SucursalFieldCollection.Add(TemplateFields)

                '------------------- city -------------------------------
                TemplateFields = New CLS_Template_Fields
                With TemplateFields
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Municipio"
                    .Documentation = ""
                    .FieldName = DataLayer.DefaultBooks.Sucursal.CityField.ToString.Trim
                    .FieldType = "cTexto"
                    .isMandatory = True
                    .Length = 200
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 36
                End With
                SucursalFieldCollection.Add(TemplateFields)

                '------------------- phone1 -------------------------------
                TemplateFields = New CLS_Template_Fields
                With TemplateFields
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Teléfono"
                    .Documentation = ""
                    .FieldName = DataLayer.DefaultBooks.Sucursal.Phone1Field.ToString.Trim
                    .FieldType = "cTexto"
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 48
                End With
                SucursalFieldCollection.Add(TemplateFields)

                '------------------- phone2 -------------------------------
                TemplateFields = New CLS_Template_Fields
                With TemplateFields
                    .Coord_X = 205
                    .Coord_Y = 125
                    .Description = "Teléfono 2"
                    .Documentation = ""
                    .FieldName = DataLayer.DefaultBooks.Sucursal.Phone2Field.ToString.Trim
                    .FieldType = "cTexto"
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 52
                End With
                SucursalFieldCollection.Add(TemplateFields)

                '------------------- fax -------------------------------
                TemplateFields = New CLS_Template_Fields
                With TemplateFields
                    .Coord_X = 405
                    .Coord_Y = 125
                    .Description = "Fax"
                    .Documentation = ""
                    .FieldName = DataLayer.DefaultBooks.Sucursal.FaxField.ToString.Trim
                    .FieldType = "cTexto"
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 56
                End With
                SucursalFieldCollection.Add(TemplateFields)

                '------------------- email -------------------------------
                TemplateFields = New CLS_Template_Fields
                With TemplateFields
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Correo electrónico"
                    .Documentation = ""
                    .FieldName = DataLayer.DefaultBooks.Sucursal.EmailField.ToString.Trim
                    .FieldType = "cTexto"
                    .isMandatory = False
                    .Length = 200
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 60
                End With
                SucursalFieldCollection.Add(TemplateFields)

                '------ Agregando Campo Estado --------------------------
                TemplateFields = New CLS_Template_Fields
                With TemplateFields
                    .Coord_X = 205
                    .Coord_Y = 145
                    .Description = "Estado"
                    .Documentation = ""
                    ' Unlike the other entries, this name is a fixed literal rather than a
                    ' data-layer field constant.
                    .FieldName = "Estado"
                    ' The three list entries (Estado, IdEstado and CP) use FieldType cListaValores
                    ' with Length 0 and a distinct Letter each, while every text entry leaves
                    ' Letter empty.
                    .FieldType = "cListaValores"
                    .isMandatory = True
                    .Length = 0
                    .Letter = "f"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 62
                End With
                SucursalFieldCollection.Add(TemplateFields)

                ' Creando campo StateId
                TemplateFields = New CLS_Template_Fields
                With TemplateFields
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "IdEstado"
                    .Documentation = ""
                    .FieldName = DataLayer.DefaultBooks.Sucursal.StateIdField.ToString.Trim
                    .FieldType = "cListaValores"
                    .isMandatory = True
                    .Length = 0
                    .Letter = "n"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 64
                End With
                SucursalFieldCollection.Add(TemplateFields)

                ' Postal code appears in the template, but this class has no matching property, so
                ' GetData and Save do not carry it. It is also the only entry with Documentation
                ' set.
                TemplateFields = New CLS_Template_Fields
                With TemplateFields
                    .Coord_X = 205
                    .Coord_Y = 165
                    .Description = "CP"
                    .Documentation = "CP"
                    .FieldName = DataLayer.DefaultBooks.Sucursal.PostalCodeField.ToString.Trim
                    .FieldType = "cListaValores"
                    .isMandatory = False
                    .Length = 0
                    .Letter = "c"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 68
                End With
                SucursalFieldCollection.Add(TemplateFields)
                ' Returns fourteen entries. Referencia, RFC and Pais are kept by the class but
                ' have no entry in this layout.
                Return SucursalFieldCollection

            Catch ex As Exception
                Dim Msg As String
                Msg = "Error al obtener los datos del Puesto; " & ex.Message
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Uses no instance state apart from calling the shared layout builder, so any instance,
        ''' including one from the parameterless constructor, produces the same structure. The
        ''' exception is the current user, which is read from the global gUsuario.
        ''' </summary>
        Public Function GetSucursalBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                ' This local variable shadows the class constant BookName, so the structure is
                ' built with "Sucursal" as its book name, while BookInfo.Name and the template
                ' description use "eSucurOrders".
                Dim BookName As String = "Sucursal"
                Dim BookInfo As New CLS_BookInfo
                With BookInfo
                    ' A new book starts with both its initial and current folio at 1 and status 0.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Records the current user's login taken from the global gUsuario at the time
                    ' of the call.
                    .LastUser = gUsuario.Login
                    .Name = "eSucurOrders"
                    .Description = "Sucursales"
                    .Status = 0
                End With    'BookInfo

                Dim Template As New CLS_Template
                With Template
                    .Description = "eSucurOrders"
                    ' Builds a fresh field collection on each call, so separate structures do not
                    ' share template field objects.
                    .Fields = SucursalFieldCollection()
                    .Version = "3.6.6.8"
                End With    'Template

                ' The assembly name is passed through unchanged. Any failure while building the
                ' structure is rethrown with a message naming the book.
                Return New CLS_BookStructure(AssemblyName, BookInfo, BookName, Template)

            Catch ex As Exception
                Dim Msg As String = String.Format("Error al obtener la estructura del libro eSucurOrders; {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

        End Function

        Public Overrides ReadOnly Property Book_Name As String
            Get
                ' Returns the same literal as the BookName constant rather than the "Sucursal"
                ' name that GetSucursalBookStructure passes to the structure.
                Return "eSucurOrders"
            End Get
        End Property

        Public Overrides Sub VerifyHelpinFields()
        End Sub

    End Class

End Namespace
