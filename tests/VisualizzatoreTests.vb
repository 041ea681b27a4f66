' Test di LoadVisualizzatore: la finestra del visualizzatore dei report (sotto Xvfb).
Imports System.Windows.Forms

Public Class VisualizzatoreTests

    <Fact>
    Public Sub LoadVisualizzatore_ApreLaFinestraConIlTitoloELeRigheDelFile()
        Dim strFile As String = Path.GetTempFileName()
        File.WriteAllLines(strFile, {"RIEPILOGO IMPORTAZIONE", "Soggetti importati:    3"})

        Dim objResult As RisultatoOperazione = New SDImport().LoadVisualizzatore("Report di prova", strFile, "")

        Assert.True(objResult.Esito)
        ' Single finds the form by its title and fails if none or several are open.
        Dim objForm As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "Report di prova")
        Assert.True(objForm.Visible)
        ' The first control is a TextBox holding the file's lines unchanged, internal spacing
        ' included.
        Assert.Equal({"RIEPILOGO IMPORTAZIONE", "Soggetti importati:    3"}, CType(objForm.Controls(0), TextBox).Lines)
        ' Closing the form keeps it out of OpenForms for later tests.
        objForm.Close()
    End Sub

    <Fact>
    Public Sub LoadVisualizzatore_UnFileMancanteSollevaLEccezione()
        ' A missing file surfaces as a FileNotFoundException rather than a failed result.
        Assert.Throws(Of FileNotFoundException)(Sub() Call New SDImport().LoadVisualizzatore("Report", Path.Combine(Path.GetTempPath, "manca.txt"), ""))
    End Sub

End Class
