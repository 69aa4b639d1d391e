' Offers reflection helpers. AssemblyHelper reads the title or product attribute of the calling
' assembly and falls back to the assembly's file name. EnumHelper turns the enum members that
' carry SRDescriptionAttribute into ValueObject entries of resource text and value.
' PropertyInfoHelper writes a value through a PropertyInfo, first converting it when the property
' is one of several numeric or Boolean types.
Imports System.Reflection

Public Class AssemblyHelper
    ''' <summary>
    ''' GetCallingAssembly refers to the assembly of the method that called this helper, not this
    ''' library. Inlining by the JIT can change which assembly that is.
    ''' </summary>
    Public Shared Function getAssemblyTitle() As String
        ' Get all Title attributes on this assembly
        Dim attributes() As Object = System.Reflection.Assembly.GetCallingAssembly().GetCustomAttributes(GetType(System.Reflection.AssemblyTitleAttribute), False)
        ' If there is at least one Title attribute
        If attributes.Length > 0 Then
            ' Select the first one
            Dim titleAttribute As AssemblyTitleAttribute = CType(attributes(0), System.Reflection.AssemblyTitleAttribute)
            ' Only the first Title attribute is used.
            Return titleAttribute.Title
        End If
        ' If there was no Title attribute, return the assembly file name
        Return System.IO.Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetCallingAssembly().CodeBase)
    End Function

    ''' <summary>
    ''' Same lookup as getAssemblyTitle, for AssemblyProductAttribute with the same file-name
    ''' fallback.
    ''' </summary>
    Public Shared Function getAssemblyProduct() As String
        ' Get all Product attributes on this assembly
        Dim attributes() As Object = System.Reflection.Assembly.GetCallingAssembly().GetCustomAttributes(GetType(System.Reflection.AssemblyProductAttribute), False)
        ' If there is at least one Product attribute
        If attributes.Length > 0 Then
            ' Select the first one
            Dim productAttribute As AssemblyProductAttribute = CType(attributes(0), System.Reflection.AssemblyProductAttribute)
            Return productAttribute.Product
        End If
        ' If there was no Product attribute, return the assembly file name
        Return System.IO.Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetCallingAssembly().CodeBase)
    End Function
End Class

Public Class EnumHelper

    ''' <example>
    ''' <code language="VB">
    ''' Dim TransformCategories As List(Of ValueObject(Of Category)) =
    '''     EnumHelper.getValueDescriptionList(Of Category)()
    ''' </code>
    ''' </example>
    Public Shared Function getValueDescriptionList(Of T)() As List(Of ValueObject(Of T))
        Dim model As Type = GetType(T)
        ' A type that is not an enum fails at once with TypeLoadException instead of returning an
        ' empty list.
        If (Not model.IsEnum) Then
            Throw New TypeLoadException("[getValueDescriptionList(of T)(1)] supports only enumerated types. The currently passed type [" & model.FullName & "] is not an enumerated type")
        End If
        Dim returnObject As New List(Of ValueObject(Of T))
        ' GetFields also returns the enum's hidden instance field. That field carries no
        ' SRDescriptionAttribute, so the filter below skips it.
        Dim modelMembers() As System.Reflection.FieldInfo = model.GetFields()
        For Each member As System.Reflection.FieldInfo In modelMembers
            Dim descriptionAttribute As SRDescriptionAttribute = _
                CType(Attribute.GetCustomAttribute(member, GetType(SRDescriptionAttribute), True), SRDescriptionAttribute)
            ' Members without the attribute are left out, so the list can be shorter than the enum
            ' or empty.
            If (Not descriptionAttribute Is Nothing) Then
                ' The description text was already resolved from resources when the attribute was
                ' built. GetValue ignores its object argument for static enum fields.
                returnObject.Add(New ValueObject(Of T)(descriptionAttribute.Description, CType(member.GetValue(model), T)))
            End If
        Next
        Return returnObject
    End Function
End Class


Public Class PropertyInfoHelper
    ''' <summary>
    ''' 将值写入到指定的数据对象中
    ''' </summary>
    Public Shared Sub writePropertyValue(ByVal pInfo As PropertyInfo, ByVal pDataObject As Object, ByVal pValue As Object,
                                  ByVal pIndex As Integer?)

        ' Nothing means a non-indexed property; otherwise the index is passed as a one-element
        ' array.
        Dim lIndex() As Object = Nothing
        If pIndex.HasValue() Then
            lIndex = New Object() {pIndex}
        End If
        With pInfo
            If .PropertyType Is GetType(Double) OrElse .PropertyType Is GetType(Double?) Then
                .SetValue(pDataObject, Convert.ToDouble(pValue), lIndex)
            ElseIf .PropertyType Is GetType(Single) OrElse .PropertyType Is GetType(Single?) Then
                .SetValue(pDataObject, Convert.ToSingle(pValue), lIndex)
            ElseIf .PropertyType Is GetType(Int16) OrElse .PropertyType Is GetType(Int16?) Then
                ' A source value out of range, such as 40000 for Int16, raises OverflowException.
                .SetValue(pDataObject, Convert.ToInt16(pValue), lIndex)
            ElseIf .PropertyType Is GetType(UInt16) OrElse .PropertyType Is GetType(UInt16?) Then
                .SetValue(pDataObject, Convert.ToUInt16(pValue), lIndex)
            ElseIf .PropertyType Is GetType(UInt32) OrElse .PropertyType Is GetType(UInt32?) Then
                .SetValue(pDataObject, Convert.ToUInt32(pValue), lIndex)
            ElseIf .PropertyType Is GetType(Int32) OrElse .PropertyType Is GetType(Int32?) Then
                .SetValue(pDataObject, Convert.ToInt32(pValue), lIndex)
            ElseIf .PropertyType Is GetType(Boolean) OrElse .PropertyType Is GetType(Boolean?) Then
                ' Convert.ToBoolean accepts "True" or "false" text and numbers, but text such as
                ' "1" raises FormatException.
                .SetValue(pDataObject, Convert.ToBoolean(pValue), lIndex)
            ElseIf .PropertyType Is GetType(Decimal) OrElse .PropertyType Is GetType(Decimal?) Then
                .SetValue(pDataObject, Convert.ToDecimal(pValue), lIndex)
            Else
                ' Any other property type receives pValue unchanged, and SetValue throws if the
                ' type does not fit.
                .SetValue(pDataObject, pValue, lIndex)
            End If
        End With
    End Sub

End Class
