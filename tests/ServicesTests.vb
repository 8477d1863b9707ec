''' <summary>
''' Server messages with their long texts, and the variant catalog reader.
''' </summary>
Public Class ServicesTests

    <Fact>
    Public Sub DoubleClickingAMessageWritesItsLongTextWithItsParametersToTemp()
        Dim lScreen As BExVarScreen = OpenScreen(NewContainer(DataFile()))
        TypeInto(Dropdown(lScreen, "ZCOUNTRY"), "XX")
        ' Files already in the temp folder are listed first, so Except below leaves only the one
        ' this test writes; Single requires exactly one.
        Dim lBefore As String() = IO.Directory.GetFiles(IO.Path.GetTempPath(), "BExError_*.html")
        Dim lWithoutSelection As Exception = Nothing
        WhenShown(Of BExServerError)(Sub(lErrors)
                                         ' Double-clicking with no row selected must not throw;
                                         ' Record.Exception returns Nothing when it doesn't.
                                         lWithoutSelection = Record.Exception(Sub() Raise(lErrors.lstErrors, "OnDoubleClick", EventArgs.Empty))
                                         lErrors.lstErrors.Items(0).Selected = True
                                         ' Mono's Process.Start cannot hand the written file to a browser here, and throws.
                                         Try
                                             Raise(lErrors.lstErrors, "OnDoubleClick", EventArgs.Empty)
                                         Catch lError As Reflection.TargetInvocationException
                                         End Try
                                         lErrors.Close()
                                     End Sub)
        ' Check sends the XX value to the server, which produces the message whose long text is
        ' written.
        lScreen.cmdCheck.PerformClick()
        Assert.Null(lWithoutSelection)
        Dim lWritten As String = IO.Directory.GetFiles(IO.Path.GetTempPath(), "BExError_*.html").Except(lBefore).Single()
        ' The written long text has its parameters filled in: the variable, the InfoObject and the
        ' rejected value.
        Assert.Contains("Variable Country takes the values of InfoObject 0COUNTRY, and XX is not one of them.", IO.File.ReadAllText(lWritten))
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub VariantCatalogReadsFromXml()
        Dim lXml As String = "<VARIANTS><T_CATALOG><RSR_S_PARA_CATALOG><PARAMNM>V1</PARAMNM><TXTLG>Europe</TXTLG><PERSONAL>X</PERSONAL></RSR_S_PARA_CATALOG>" &
                             "<RSR_S_PARA_CATALOG><PARAMNM>V2</PARAMNM><TXTLG>Asia</TXTLG></RSR_S_PARA_CATALOG></T_CATALOG></VARIANTS>"
        ' XmlSerializer maps the catalog's elements onto the variant catalog type's members.
        Dim lSerializer As New Xml.Serialization.XmlSerializer(GetType(BExVarDeSer.BExDeSer_VariantCatalog))
        Dim lCatalog As BExVarDeSer.BExDeSer_VariantCatalog = CType(lSerializer.Deserialize(New IO.StringReader(lXml)), BExVarDeSer.BExDeSer_VariantCatalog)
        ' The second entry has no PERSONAL element; VB's & turns a Nothing into an empty string,
        ' which is why "V2 Asia " ends with a space.
        Assert.Equal({"V1 Europe X", "V2 Asia "}, lCatalog.Variants.Select(Function(lVariant) lVariant.Paramnm & " " & lVariant.TxtLg & " " & lVariant.Personal).ToArray())
    End Sub
End Class
