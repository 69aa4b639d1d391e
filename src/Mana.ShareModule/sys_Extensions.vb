' Provides component-model attributes whose description, display name or category text is looked
' up in resources. The resources are named after a given type's full name in that type's assembly.
' The lookups happen in SupportResource, which builds a ResourceManager for each call. It returns
' strings with fallbacks, images, or text in which {key} placeholders are replaced by resource
' values. The attribute text is resolved once, when the attribute object is constructed.
Imports System.Globalization
Imports System.Resources
Imports System.Text.RegularExpressions

''' <summary>
''' 资源文件描述
''' </summary>
<AttributeUsage(AttributeTargets.All)>
Public Class SRDescriptionAttribute
    Inherits System.ComponentModel.DescriptionAttribute
    ''' <param name="pNameRes">不能带r/R.或者前缀</param>
    Sub New(ByVal pType As Type, ByVal pNameRes As String)
        ' Two arguments select the overload with an optional culture. Nothing means the current UI
        ' culture, and a missing key yields the key itself.
        MyBase.New(SupportResource.getStringFromResByType(pType, pNameRes))
    End Sub
End Class

''' <summary>
''' 资源文件描述
''' </summary>
Public Class SRDisplayNameAttribute
    Inherits System.ComponentModel.DisplayNameAttribute
    Private _NameRes As String

    ''' <param name="pNameRes">不能带r/R.或者前缀,找不到默认返回pNameRes</param>
    Public Sub New(ByVal pType As Type, ByVal pNameRes As String)
        ' The third string argument selects the default-value overload, so an unknown key shows
        ' pNameRes unchanged.
        MyBase.New(SupportResource.getStringFromResByType(pType, pNameRes, pNameRes))
    End Sub
End Class

''' <summary>
''' 用资源文件描述内容，**********为分拆的资源文件前缀
''' </summary>
Public Class SRReplaceDisplayNameAttribute
    Inherits System.ComponentModel.DisplayNameAttribute
    Private _NameRes As String

    ''' <param name="pType">读取主资源文件</param>
    ''' <param name="pText">{+分拆的资源前缀*********}</param>
    Public Sub New(ByVal pType As Type, ByVal pText As String)
        ' Placeholders such as {Name} in pText are resolved against pType's resources for the
        ' current UI culture.
        MyBase.New(SupportResource.replaceByRS(pType, pText))
    End Sub
End Class

''' <summary>
''' 资源文件描述
''' </summary>
<AttributeUsage(AttributeTargets.All)>
Public Class SRCategoryAttribute
    Inherits System.ComponentModel.CategoryAttribute
    ''' <param name="pNameRes">不能带r/R.或者前缀</param>
    Sub New(ByVal pType As Type, ByVal pNameRes As String)
        MyBase.New(SupportResource.getStringFromResByType(pType, pNameRes))
    End Sub
End Class

''' <summary>
''' 用资源文件描述内容，**********为分拆的资源文件前缀
''' </summary>
Public Class SRReplaceCategoryAttribute
    Inherits System.ComponentModel.CategoryAttribute

    ''' <param name="pType">读取主资源文件</param>
    ''' <param name="pText">{+分拆的资源前缀*********}</param>
    Public Sub New(ByVal pType As Type, ByVal pText As String)
        MyBase.New(SupportResource.replaceByRS(pType, pText))
    End Sub
End Class

''' <summary>
''' 很多代码中的参数为r.aba-001,但是界面设计器界面需要从资源中读取数据，为了不同多个代码，重新创建一个资源，希望读取的
''' 资源值不是r.aba-001的值，而是取其他地方，无论名称加上r.或者不加都取最后一个.后面的val值，如果没有点则取全值
''' </summary>
Public Class SupportResource

    ''' <summary>
    ''' 直接使用pNameRes资源名称读取值，如果没有特殊请使用
    ''' </summary>
    ''' <returns>不能带r/R.或者前缀</returns>
    Public Shared Function getStringFromResByType(ByVal pType As Type, ByVal pNameRes As String, Optional ByVal pResourceCulture As System.Globalization.CultureInfo = Nothing) As String
        Try
            ' The base name is the type's full name. A type Mana.Res.Strings therefore reads
            ' Mana.Res.Strings.resources from the type's assembly.
            Dim rm As ResourceManager = New ResourceManager(pType.FullName, pType.Assembly)
            Dim lValue As String = rm.GetString(pNameRes, pResourceCulture)
            ' A missing key returns the key, so a display never shows an empty label for an
            ' unknown name.
            If lValue Is Nothing Then Return pNameRes
            Return lValue
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 直接使用pNameRes资源名称读取值，如果没有特殊请使用，只有以r或者R开头才读取
    ''' </summary>
    ''' <returns>不能带r/R.或者前缀</returns>
    Public Shared Function getStringFromResByTypeWithBeginR(ByVal pType As Type, ByVal pNameRes As String, Optional ByVal pResourceCulture As CultureInfo = Nothing) As String
        Try
            ' Names not starting with r or R, compared case-insensitively, are returned unchanged
            ' without any lookup. For example, "title" stays "title" while "rTitle" is looked up.
            ' A missing key here yields Nothing, not the name.
            If Not pNameRes.StartsWith("r", StringComparison.CurrentCultureIgnoreCase) Then Return pNameRes
            Dim rm As ResourceManager = New ResourceManager(pType.FullName, pType.Assembly)
            Return rm.GetString(pNameRes, pResourceCulture)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 直接使用pNameRes资源名称读取值，如果没有特殊请使用
    ''' </summary>
    ''' <param name="pNameRes">不能带r/R.或者前缀</param>
    ''' <param name="pDefaultValue">默认值</param>
    Public Shared Function getStringFromResByType(ByVal pType As Type, ByVal pNameRes As String, ByVal pDefaultValue As String) As String
        Try
            Dim rm As ResourceManager = New ResourceManager(pType.FullName, pType.Assembly)
            Dim lValue As String = rm.GetString(pNameRes, System.Threading.Thread.CurrentThread.CurrentUICulture)
            If lValue Is Nothing Then Return pDefaultValue
            Return lValue
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 直接使用pNameRes资源名称读取值，如果没有特殊请使用
    ''' </summary>
    ''' <param name="pNameRes">不能带r/R.或者前缀</param>
    ''' <param name="pDefaultValue">默认值</param>
    Public Shared Function getStringFromResByTypeWithBeginR(ByVal pType As Type, ByVal pNameRes As String, ByVal pDefaultValue As String) As String
        Try
            ' Same prefix rule as the other ...WithBeginR overload, but a missing key yields
            ' pDefaultValue.
            If Not pNameRes.StartsWith("r", StringComparison.CurrentCultureIgnoreCase) Then Return pNameRes
            Dim rm As ResourceManager = New ResourceManager(pType.FullName, pType.Assembly)
            Return If(rm.GetString(pNameRes, System.Threading.Thread.CurrentThread.CurrentUICulture), pDefaultValue)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 读取图片
    ''' </summary>
    ''' <param name="pNameRes">不能带r/R.或者前缀</param>
    Public Shared Function getImageFromResByType(ByVal pType As Type, ByVal pNameRes As String, Optional ByVal pResourceCulture As System.Globalization.CultureInfo = Nothing) As System.Drawing.Bitmap
        ' A missing resource gives Nothing. A resource that is not a Bitmap makes the CType throw
        ' InvalidCastException.
        Dim rm As ResourceManager = New ResourceManager(pType.FullName, pType.Assembly)
        Dim lValue As Object = rm.GetObject(pNameRes, pResourceCulture)
        Return CType(lValue, System.Drawing.Bitmap)
    End Function

    ''' <summary>
    ''' 替换所有字符串中{***}中的值到资源中调用
    ''' </summary>
    ''' <remarks>替换掉{}以及{}内的字符串，调用资源文件读取</remarks>
    Public Overloads Shared Function replaceByRS(ByVal pType As Type, ByVal pSource As String, Optional ByVal pResourceCulture As System.Globalization.CultureInfo = Nothing) As String
        Try
            ' The pattern matches braces around one or more letters, digits or underscores. For
            ' example, "{Title}" matches, while "{a.b}" and "{}" do not.
            Dim lMatches As MatchCollection = Regex.Matches(pSource, "\{\w+?\}", RegexOptions.IgnoreCase)
            If lMatches.Count > 0 Then
                Dim rm As ResourceManager = New ResourceManager(pType.FullName, pType.Assembly)
                ' Keys in the text need not match the resource names' case.
                rm.IgnoreCase = True
                For Each vMatch As Match In lMatches
                    If vMatch.Success Then
                        ' Strips the surrounding braces, so "{Title}" becomes the key "Title".
                        Dim lKey As String = vMatch.Value.Substring(1, vMatch.Value.Length - 2)
                        Dim lValue As String = rm.GetString(lKey, pResourceCulture)
                        ' String.Replace changes every occurrence of that placeholder. For
                        ' example, with Title mapped to "Report", "Save {Title}" becomes "Save
                        ' Report". A key with no resource yields Nothing, and the placeholder is
                        ' removed.
                        pSource = pSource.Replace(vMatch.Value, lValue)
                    End If
                Next
            End If
            ' Text without placeholders is returned unchanged, and no ResourceManager is created.
            Return pSource
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
