Imports System.ComponentModel
Imports System.Reflection
Namespace ObjLib
''' <summary>
''' Shows enum fields as their DescriptionAttribute text when editing, using the field name when a
''' field has no description.
''' </summary>
Public Class EnumDescriptionTypeConverter : Inherits System.ComponentModel.EnumConverter

    Public Sub New(ByVal type As Type)
        MyBase.New(type)

    End Sub

    ''' <summary>
    ''' Strings are accepted, along with any source type the standard Enum converter accepts.
    ''' </summary>
    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean

        'We only accept conversion from strings and from our enumeration
        Return (sourceType Is GetType(String)) OrElse
                TypeDescriptor.GetConverter(GetType(System.Enum)).CanConvertFrom(context, sourceType)

    End Function


    ''' <summary>
    ''' A string becomes an enum value, while an enum value comes back as its description string
    ''' rather than an enum.
    ''' </summary>
    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext,
                                        ByVal culture As System.Globalization.CultureInfo,
                                        ByVal value As Object) As Object
        If TypeOf (value) Is String Then
            Return GetEnumValue(Me.EnumType, value)
        Else
            If (TypeOf (value) Is System.Enum) Then
                Return GetEnumDescription(DirectCast(value, System.Enum))
            Else
                Return MyBase.ConvertFrom(context, culture, value)

            End If
        End If
    End Function

    ''' <summary> 
    ''' Override of the convertto method 
    ''' </summary> 
    ''' <param name="value">the enumeration value</param> 
    ''' <param name="culture">Culture info</param> 
    ''' <param name="context">Type descriptor</param> 
    ''' <param name="destinationType">Destination type (string)</param> 
    ''' <returns>String</returns> 
    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object

        'Return default text if this is the string type and we have an enumeration value
        If TypeOf (value) Is System.Enum AndAlso destinationType Is GetType(String) Then
            Return GetEnumDescription(DirectCast(value, System.Enum))
        Else
            'if the value is already a field name,
            'get the description of that field
            If TypeOf (value) Is String AndAlso destinationType Is GetType(String) Then
                ' A string that is already a field name is shown as that field's description.
                Return GetEnumDescription(Me.EnumType, value)
            Else
                'We can't handle this, pass on to the base class and hope for the best
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            End If
        End If
    End Function

    Public Shared Function GetEnumDescription(ByVal value As System.Enum) As String

        'Get the type of the description property, we want the description enumeration attribute
        Try
            ' Values that are not a single named field, such as combined flags or undefined
            ' numbers, find no field; the exception is caught and the value's own text returned.
            Dim attributes As DescriptionAttribute() = DirectCast(value.GetType().GetField(value.ToString()).GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
            Return If((attributes.Length > 0), attributes(0).Description, value.ToString())
        Catch ex As Exception
            Return value.ToString()
        End Try

    End Function
    ''' <summary>
    ''' No exception handling here: a name that matches no field throws, because GetField returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetEnumDescription(ByVal value As Type, ByVal name As String) As String

        'Get the type of the description property, we want the description enumeration attribute
        Dim attributes As DescriptionAttribute() = DirectCast(value.GetField(name).GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

        Return If((attributes.Length > 0), attributes(0).Description, name)
    End Function

    ''' <summary>
    ''' Fields are checked in order, description before name for each one; the first match wins, and
    ''' text that matches nothing is returned unchanged as a string.
    ''' </summary>
    Public Shared Function GetEnumValue(ByVal value As Type, ByVal description As String) As Object
        Dim fields As FieldInfo() = value.GetFields()
        Dim attributes As DescriptionAttribute()

        For Each fieldInfo In fields
            attributes = DirectCast(fieldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
            If attributes.Length > 0 AndAlso attributes(0).Description = description Then Return fieldInfo.GetValue(fieldInfo.Name)
            If fieldInfo.Name = description Then Return fieldInfo.GetValue(fieldInfo.Name)
        Next

        Return description
    End Function


End Class
End Namespace
