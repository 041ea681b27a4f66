' Stand-in del framework: il visualizzatore dei report (finestra Windows Forms).
Imports System.Drawing
Imports System.Windows.Forms

Namespace Pres_Visualizzatore

    ''' <summary>
    ''' Report da mostrare: le righe elaborate e l'orientamento
    ''' </summary>
    <Serializable()> _
    Public Class InfoReport
        Public ResultElab As Specialized.StringCollection = Nothing
        Public Landscape As Boolean = False
    End Class

    ''' <summary>
    ''' Finestra che mostra le righe del report in un carattere a larghezza fissa. Il report è letto
    ''' dai dati dell'AppDomain con il nome dato.
    ''' </summary>
    Public Class Visualizzatore
        Inherits Form

        Friend ReadOnly txtReport As TextBox

        Public Sub New(ByVal strTitolo As String, ByVal strNomeVar As String)
            Dim objInfoReport As InfoReport = CType(AppDomain.CurrentDomain.GetData(strNomeVar), InfoReport)
            Me.Text = strTitolo
            Me.Size = If(objInfoReport.Landscape, New Size(1000, 600), New Size(700, 800))

            txtReport = New TextBox
            txtReport.Multiline = True
            txtReport.ReadOnly = True
            txtReport.ScrollBars = ScrollBars.Both
            txtReport.WordWrap = False
            txtReport.Dock = DockStyle.Fill
            txtReport.Font = Pres_Utility.SHR.FontReport
            txtReport.BackColor = Pres_Utility.SHR.ColoreSfondo
            Dim aRighe(objInfoReport.ResultElab.Count - 1) As String
            objInfoReport.ResultElab.CopyTo(aRighe, 0)
            txtReport.Lines = aRighe
            Me.Controls.Add(txtReport)
        End Sub
    End Class

End Namespace

Namespace Pres_Utility

    ''' <summary>
    ''' Caratteri e colori usati dal visualizzatore
    ''' </summary>
    Public Class SHR
        Public Shared FontReport As Font = Nothing
        Public Shared ColoreSfondo As Color = Color.White

        ''' <summary>
        ''' Carica i caratteri e i colori del visualizzatore
        ''' </summary>
        Public Shared Sub dsFontsColore()
            FontReport = New Font(FontFamily.GenericMonospace, 9.0F)
            ColoreSfondo = Color.White
        End Sub
    End Class

End Namespace
