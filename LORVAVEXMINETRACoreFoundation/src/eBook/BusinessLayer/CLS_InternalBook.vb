Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Base of the books defined in code. Many books only declare their own BookName (shadowing
    ''' it, or Shared) and a Shared GetTemplateFieldStruct; through IInternalBook these members
    ''' reach the most derived public member of the same name, so such a book still installs under
    ''' its own name and fields. The base class alone has no name, and the installer skips it.
    ''' </summary>
    Public Class CLS_InternalBook
        Implements IInternalBook

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The text before a bar: template-only books give "Name|Description" (their m_BookName is the name).
        ''' </summary>
        Public Overridable ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return NameAndDescription()(0)
            End Get
        End Property

        Private Function NameAndDescription() As String()
            Dim Found As Boolean
            Dim Value As Object = GetDerivedMember("BookName", Found)
            If Not Found Then Value = GetDerivedMember("getBookName", Found)
            If Not Found Then
                Dim fi As FieldInfo = Me.GetType.GetField("m_BookName", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.FlattenHierarchy)
                If fi IsNot Nothing Then Value = fi.GetValue(Me)
            End If
            If Value Is Nothing Then Return New String() {String.Empty}
            Return CStr(Value).Split("|"c)
        End Function

        Public Overridable ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Dim Found As Boolean
                Dim Value As Object = GetDerivedMember("BookDescription", Found)
                If Not Found Then Return NameAndDescription().Last()
                Return CStr(Value)
            End Get
        End Property

        Public Overridable ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Dim Found As Boolean
                Dim Value As Object = GetDerivedMember("Version", Found)
                If Not Found OrElse Value Is Nothing Then Return String.Empty
                Return CStr(Value)
            End Get
        End Property

        Public Overridable ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Dim Found As Boolean
                Dim Value As Object = GetDerivedMember("FixedHeaderTable", Found)
                If Not Found Then Return True
                Return CBool(Value)
            End Get
        End Property

        Public Overridable Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim Found As Boolean
            Return CType(GetDerivedMember("GetTemplateFieldStruct", Found), CLS_Template_Field_Collection)
        End Function

        ''' <summary>
        ''' Reads the parameterless public property or function MemberName (instance or Shared)
        ''' declared by the most derived class that has one, between this object's class and
        ''' CLS_InternalBook. Overrides of the members above are skipped: a call on them already
        ''' went to the derived code.
        ''' </summary>
        Private Function GetDerivedMember(ByVal MemberName As String, ByRef Found As Boolean) As Object
            Const Flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.DeclaredOnly Or BindingFlags.IgnoreCase
            Found = False
            Dim t As Type = Me.GetType
            While t IsNot Nothing AndAlso t IsNot GetType(CLS_InternalBook)
                Dim pi As PropertyInfo = t.GetProperty(MemberName, Flags, Nothing, Nothing, Type.EmptyTypes, Nothing)
                If pi IsNot Nothing AndAlso pi.GetGetMethod() IsNot Nothing AndAlso Not IsBaseOverride(pi.GetGetMethod()) Then
                    Found = True
                    Return pi.GetValue(If(pi.GetGetMethod().IsStatic, Nothing, Me), Nothing)
                End If
                Dim mi As MethodInfo = t.GetMethod(MemberName, Flags, Nothing, Type.EmptyTypes, Nothing)
                If mi IsNot Nothing AndAlso Not mi.IsGenericMethodDefinition AndAlso mi.ReturnType IsNot GetType(Void) AndAlso Not IsBaseOverride(mi) Then
                    Found = True
                    Return mi.Invoke(If(mi.IsStatic, Nothing, Me), Nothing)
                End If
                t = t.BaseType
            End While
            Return Nothing
        End Function

        Private Shared Function IsBaseOverride(ByVal mi As MethodInfo) As Boolean
            Return Not mi.IsStatic AndAlso mi.GetBaseDefinition().DeclaringType Is GetType(CLS_InternalBook)
        End Function
    End Class
End Namespace
