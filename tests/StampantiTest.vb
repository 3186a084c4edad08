' Needs the stand-in printers of stubs/printers.sh: Ufficio (the default) and Magazzino.
Public Class StampantiTest

    Private Function Esegui(pArgomenti As String) As Integer
        ' The assembly path is quoted so that a path with spaces stays a single argument, and the
        ' exit code is returned only after the process ends.
        Dim lProcesso = Diagnostics.Process.Start("mono", """" & GetType(Stampanti.FLista).Assembly.Location & """ " & pArgomenti)
        lProcesso.WaitForExit()
        Return lProcesso.ExitCode
    End Function

    <Fact>
    Public Sub XmlEsportaLeStampanti()
        Dim lFile = IO.Path.GetTempFileName()
        Assert.Equal(0, Esegui("-xml " & lFile))
        Dim lDocumento = XDocument.Load(lFile)
        ' WriteXml writes Boolean columns as "true" or "false", and ToDictionary throws if two
        ' printers share a name.
        Dim lStampanti = lDocumento...<Stampante>.ToDictionary(Function(s) s.<Nome>.Value, Function(s) s.<Predefinita>.Value)
        Assert.Equal("true", lStampanti("Ufficio"))
        Assert.Equal("false", lStampanti("Magazzino"))
        ' Without -forzadriver the table has no Formati column, so no such elements are written.
        Assert.Empty(lDocumento...<Formati>)
    End Sub

    <Fact>
    Public Sub ForzaDriverLeggeFormatiECassetti()
        Dim lFile = IO.Path.GetTempFileName()
        Assert.Equal(0, Esegui("-forzadriver -xml " & lFile))
        Dim lStampanti = XDocument.Load(lFile)...<Stampante>
        Assert.All(lStampanti, Sub(s) Assert.Contains("A4", s.<Formati>.Value.Split({"; "}, StringSplitOptions.None)))
        Assert.Contains("Cassette", lStampanti.Single(Function(s) s.<Nome>.Value = "Magazzino").<Cassetti>.Value.Split({"; "}, StringSplitOptions.None))
    End Sub

    <Fact>
    Public Sub XmlInCartellaInesistenteEsceCon2()
        ' The random folder is never created, so the export cannot write there and exit code 2 is
        ' expected.
        Assert.Equal(2, Esegui("-xml " & IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString(), "s.xml")))
    End Sub

    <Fact>
    Public Sub FinestraMostraLeStampanti()
        Using lFLista As New Stampanti.FLista With {.ForzaDriver = True}
            ' Show raises OnLoad, which binds the grid, and the names are then sorted so that the
            ' installation order does not matter.
            lFLista.Show()
            Dim lGriglia = lFLista.Controls.OfType(Of DataGridView).Single()
            Assert.Equal({"Magazzino", "Ufficio"}, lGriglia.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Nome").Value).OrderBy(Function(n) n))
        End Using
    End Sub

End Class
