Imports System.Drawing
Imports Mana.ShareModule
Imports Xunit

''' <summary>
''' SupportResource and the attributes that read their text from TestResources.resx.
''' </summary>
Public Class ResourceTests
    <Fact>
    Sub stringsAreReadByNameWithTheirFallbacks()
        ' A missing name returns the name itself, or the default when one is given.
        Assert.Equal("Red", SupportResource.getStringFromResByType(GetType(TestResources), "rRed"))
        Assert.Equal("rMissing", SupportResource.getStringFromResByType(GetType(TestResources), "rMissing"))
        Assert.Equal("d", SupportResource.getStringFromResByType(GetType(TestResources), "rMissing", "d"))
        ' The BeginR variant looks up names starting with r, passes others such as "Title" through
        ' unchanged, and for a missing r name gives Nothing or the default.
        Assert.Equal("Blue", SupportResource.getStringFromResByTypeWithBeginR(GetType(TestResources), "rBlue"))
        Assert.Equal("Title", SupportResource.getStringFromResByTypeWithBeginR(GetType(TestResources), "Title"))
        Assert.Null(SupportResource.getStringFromResByTypeWithBeginR(GetType(TestResources), "rMissing"))
        Assert.Equal("Blue", SupportResource.getStringFromResByTypeWithBeginR(GetType(TestResources), "rBlue", "d"))
        Assert.Equal("Title", SupportResource.getStringFromResByTypeWithBeginR(GetType(TestResources), "Title", "d"))
        Assert.Equal("d", SupportResource.getStringFromResByTypeWithBeginR(GetType(TestResources), "rMissing", "d"))
    End Sub

    <Fact>
    Sub tokensAreReplacedByTheirResources()
        ' replaceByRS swaps each {name} for its resource text; unlike the lookups above, a missing
        ' resource becomes an empty string.
        Assert.Equal("Palette - Blue, ", SupportResource.replaceByRS(GetType(TestResources), "{title} - {rBlue}, {rMissing}"))
        Assert.Equal("no token", SupportResource.replaceByRS(GetType(TestResources), "no token"))
    End Sub

    <Fact>
    Sub imageIsReadAsBitmap()
        ' The "Pixels" resource is a bitmap two pixels wide whose first pixel is pure red; a
        ' missing name gives Nothing.
        Dim lImage As Bitmap = SupportResource.getImageFromResByType(GetType(TestResources), "Pixels")
        Assert.Equal(2, lImage.Width)
        Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), lImage.GetPixel(0, 0).ToArgb())
        Assert.Null(SupportResource.getImageFromResByType(GetType(TestResources), "Missing"))
    End Sub

    <Fact>
    Sub attributesReadTheirTextFromResources()
        ' The attributes share the fallback of the lookups: a missing name shows as itself, and
        ' the Replace variants fill {name} tokens inside a pattern.
        Assert.Equal("Red", New SRDescriptionAttribute(GetType(TestResources), "rRed").Description)
        Assert.Equal("rMissing", New SRDisplayNameAttribute(GetType(TestResources), "rMissing").DisplayName)
        Assert.Equal("Blue", New SRDisplayNameAttribute(GetType(TestResources), "rBlue").DisplayName)
        Assert.Equal("[Palette]", New SRReplaceDisplayNameAttribute(GetType(TestResources), "[{Title}]").DisplayName)
        Assert.Equal("Red", New SRCategoryAttribute(GetType(TestResources), "rRed").Category)
        Assert.Equal("Palette/Red", New SRReplaceCategoryAttribute(GetType(TestResources), "{Title}/{rRed}").Category)
    End Sub
End Class
