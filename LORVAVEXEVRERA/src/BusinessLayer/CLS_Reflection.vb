' Creates objects by type at run time, copies writable property values into a fresh instance of
' the same type, and collects the public constant fields of a type along with their values as
' strings. CopyPropertyValues relies on CreateObject for the new instance, and
' GetConstantValueStringCollection relies on GetConstantFieldInfoArray for the fields to read. No
' state is shared between calls. Apart from CreateObject, each method catches any failure, writes
' a message with the original error text to the console and throws a new Exception with that
' message.
Namespace BusinessLayer
Public Class CLS_Reflection
    ''' <summary>
    ''' Activator.CreateInstance needs a public parameterless constructor on iType and throws
    ''' otherwise, with no wrapping here.
    ''' </summary>
    Public Shared Function CreateObject(ByVal iType As Type) As Object
        Return Activator.CreateInstance(iType)
    End Function

    ''' <summary>
    ''' Makes a shallow copy: a new instance of the source's runtime type receives each writable
    ''' public property value, so reference-typed values end up shared by both objects, and
    ''' read-only properties keep whatever the constructor set. A Nothing source is rejected with an
    ''' exception before any instance is created.
    ''' </summary>
    Public Shared Function CopyPropertyValues(ByVal SourceObject As Object) As Object

        Try

            Dim TargetObject As [Object]
            Dim SourceObjectProperties As System.Reflection.PropertyInfo()
            Dim FieldInfoItem As System.Reflection.PropertyInfo

            Dim iPropertyIndexer As Integer

            If SourceObject Is Nothing Then
                Throw New Exception("El objeto enviado como argumento, con el cual se está realizando una copia de sus valores en propiedades en otro objeto de su misma clase, está con valor NOTHING.")
            End If

            TargetObject = CreateObject(SourceObject.GetType)
            SourceObjectProperties = SourceObject.GetType().GetProperties
            If SourceObjectProperties IsNot Nothing AndAlso SourceObjectProperties.Length > 0 Then

                For iPropertyIndexer = 0 To SourceObjectProperties.Length - 1

                    ' Get each item from the properties information collection
                    FieldInfoItem = SourceObjectProperties(iPropertyIndexer)

                    ' See if the property is read only
                    If FieldInfoItem.CanWrite Then

                        ' Copy the property value
                        FieldInfoItem.SetValue(TargetObject, _
                                               FieldInfoItem.GetValue(SourceObject, Nothing), _
                                               Nothing)

                    End If

                Next

            End If

            ' Assigned to the function name rather than returned, so the copy is returned when the
            ' Try block ends.
            CopyPropertyValues = TargetObject

        Catch ex As Exception

            Dim sError As String = String.Format("Error copying property values between objects of same type: objects could not be copied. The error message reported was: {0}", ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)

        End Try

    End Function

    ''' <summary>
    ''' Returns public static fields that are literal and not ReadOnly, meaning Const declarations;
    ''' FlattenHierarchy adds those declared in base classes. For an Enum type its members are such
    ''' fields, so each member is returned. The order follows GetFields, which is not guaranteed.
    ''' </summary>
    Public Shared Function GetConstantFieldInfoArray(ByVal TargetType As Type) As System.Reflection.FieldInfo()

        Try

            Dim FieldInfoItem As System.Reflection.FieldInfo
            Dim FieldInfoArray As System.Reflection.FieldInfo()
            Dim ConstantCollection As ArrayList
            Dim FieldInfoCollection As System.Reflection.FieldInfo()
            Dim iFieldInfoIndexer As Integer

            FieldInfoCollection = TargetType.GetFields(System.Reflection.BindingFlags.Static Or _
                                                       System.Reflection.BindingFlags.Public Or _
                                                       System.Reflection.BindingFlags.FlattenHierarchy)

            ConstantCollection = New ArrayList
            FieldInfoArray = FieldInfoCollection

            For iFieldInfoIndexer = 0 To FieldInfoArray.Length - 1

                ' Get each item from the field information collection
                FieldInfoItem = FieldInfoArray(iFieldInfoIndexer)

                ' See if the field is constant
                If FieldInfoItem.IsInitOnly = False AndAlso FieldInfoItem.IsLiteral Then

                    ' Add qualifying items to the collection                
                    ConstantCollection.Add(FieldInfoItem)

                End If

            Next

            ' ToArray with an element type produces a typed FieldInfo array, empty when no field
            ' qualified.
            Return CType(ConstantCollection.ToArray(GetType(System.Reflection.FieldInfo)), System.Reflection.FieldInfo())

        Catch ex As Exception

            Dim sError As String = String.Format("Error getting an array of public contants of given type: array could not be obtained. The error message reported was: {0}", ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)

        End Try

    End Function

    ''' <summary>
    ''' Reads each constant found by GetConstantFieldInfoArray and adds its value as text,
    ''' lower-cased first and then trimmed when the flags ask: a constant " Abc " with both flags
    ''' becomes "abc". Enum members come out as their names. A constant whose value is Nothing makes
    ''' ToString fail, which ends up in the Catch.
    ''' </summary>
    Public Shared Function GetConstantValueStringCollection( _
                                ByVal TargeType As Type, _
                                ByVal ConvertToLowerCase As Boolean, _
                                ByVal TrimWhiteSpace As Boolean) As System.Collections.Specialized.StringCollection

        Try

            Dim ConstantFieldInfoArray As System.Reflection.FieldInfo()
            Dim iFieldInfoIndexer As Integer
            Dim FieldInfoItem As System.Reflection.FieldInfo
            Dim ConstantValue As Object = Nothing
            Dim FormattedStringValue As String = String.Empty
            Dim ConstantValueStringCollection As New System.Collections.Specialized.StringCollection

            ConstantFieldInfoArray = CLS_Reflection.GetConstantFieldInfoArray(TargeType)

            For Each FieldInfoItem In ConstantFieldInfoArray

                ConstantValue = Nothing
                FormattedStringValue = String.Empty
                ' The fields are static, so no instance is passed.
                ConstantValue = FieldInfoItem.GetValue(Nothing)

                If ConvertToLowerCase Then
                    FormattedStringValue = ConstantValue.ToString.ToLower
                Else
                    FormattedStringValue = ConstantValue.ToString
                End If

                If TrimWhiteSpace Then
                    FormattedStringValue = FormattedStringValue.Trim
                End If

                ConstantValueStringCollection.Add(FormattedStringValue)

            Next

            Return ConstantValueStringCollection

        Catch ex As Exception

            Dim sError As String = String.Format("Error getting string collection of contant values from array of public contants: collection could not be obtained. The error message reported was: {0}", ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)

        End Try

    End Function

End Class

End Namespace
