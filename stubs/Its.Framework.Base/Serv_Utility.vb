' Stand-in del framework: Serv_Utility (chiavi delle procedure, versioni, impostazioni).
Imports System.Text.RegularExpressions

Namespace Serv_Utility

    ''' <summary>
    ''' Chiavi e nomi delle procedure .NET
    ''' </summary>
    Public Class ProcedureNET
        Public Const IdItalMenu As String = "MENU"
        Public Const IdAnagrafica As String = "ANAG"
        Public Const IdBancaDati As String = "BDAT"
        Public Const IdImmobili As String = "IMMO"
        Public Const IdBackupUnificato As String = "BKUP"

        ''' <summary>
        ''' Nome della procedura, o strDefault per una chiave sconosciuta
        ''' </summary>
        Public Shared Function NomeApplicativo(ByVal strKey As String, ByVal strDefault As String) As String
            Select Case strKey
                Case IdItalMenu : Return "ItalMenu"
                Case IdAnagrafica : Return "Anagrafica"
                Case IdBancaDati : Return "Banca Dati"
                Case IdImmobili : Return "Immobili"
                Case IdBackupUnificato : Return "Backup Unificato"
            End Select
            Return strDefault
        End Function

        ''' <summary>
        ''' Versione contenuta nel testo del Logo; per esempio "Anagrafica 2.3.1" dà "2.3.1"
        ''' </summary>
        Public Shared Function GetVersioneNet(ByVal strLogo As String) As String
            Dim objMatch As Match = Regex.Match(If(strLogo, ""), "\d+(\.\d+)+")
            If objMatch.Success = False Then
                Throw New ArgumentException(String.Format("Il Logo '{0}' non contiene una versione", strLogo))
            End If
            Return objMatch.Value
        End Function
    End Class

    ''' <summary>
    ''' Chiavi e nomi delle procedure VB6
    ''' </summary>
    Public Class ProcedureVB6
        Public Const IdItalDB As String = "ITDB"
        Public Const IdGestioneUtenti As String = "GUTE"
        Public Const IdOmnibus As String = "OMNI"

        Public Shared Function NomeApplicativo(ByVal strKey As String, ByVal strDefault As String) As String
            Select Case strKey
                Case IdItalDB : Return "ItalDB"
                Case IdGestioneUtenti : Return "Gestione Utenti"
                Case IdOmnibus : Return "Omnibus"
            End Select
            Return strDefault
        End Function
    End Class

    ''' <summary>
    ''' Impostazioni generali
    ''' </summary>
    Public Class Impostazioni
        Public Const NameDBMaster As String = "master"
    End Class

    ''' <summary>
    ''' Versione Major.Minor.Revision
    ''' </summary>
    <Serializable()> _
    Public Class Versione
        Public Major As Integer = 0
        Public Minor As Integer = 0
        Public Revision As Integer = 0

        Public Sub New(ByVal strVersione As String)
            Dim aParti() As String = strVersione.Trim.Split("."c)
            If aParti.Length > 0 Then Me.Major = Convert.ToInt32(aParti(0))
            If aParti.Length > 1 Then Me.Minor = Convert.ToInt32(aParti(1))
            If aParti.Length > 2 Then Me.Revision = Convert.ToInt32(aParti(2))
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format("{0}.{1}.{2}", Me.Major, Me.Minor, Me.Revision)
        End Function
    End Class

    Public Class GestioneVersioni
        ''' <summary>
        ''' 1 quando la seconda versione è più recente della prima, 0 se uguali, -1 se più vecchia
        ''' </summary>
        Public Shared Function CompareVersion(ByVal strVersione1 As String, ByVal strVersione2 As String) As Integer
            Dim objVer1 As New Versione(strVersione1)
            Dim objVer2 As New Versione(strVersione2)
            Dim intConfronto As Integer = objVer2.Major.CompareTo(objVer1.Major)
            If intConfronto = 0 Then intConfronto = objVer2.Minor.CompareTo(objVer1.Minor)
            If intConfronto = 0 Then intConfronto = objVer2.Revision.CompareTo(objVer1.Revision)
            Return Math.Sign(intConfronto)
        End Function
    End Class

    Public Class GestioneDataTable
        ''' <summary>
        ''' Valore della colonna, Nothing per DBNull
        ''' </summary>
        Public Shared Function ReadColumn(ByVal objRow As DataRow, ByVal strColonna As String) As Object
            If objRow.IsNull(strColonna) Then
                Return Nothing
            End If
            Return objRow(strColonna)
        End Function
    End Class

End Namespace
