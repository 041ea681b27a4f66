' Stand-in del componente COM "GestioneUtenti.Interface" (programmi, utenti, sessioni aperte).
' Legge <drive>\EVOL-STD\UTENTI\GestioneUtenti.mdb, che qui è un DataSet XML con le tabelle
' Programmi (una colonna per proprietà del programma), Utenti (Name) e Sessioni (Utente, Tabella).
Imports System.IO
Imports System.Runtime.InteropServices
Imports Its.Framework.Base.Pres_Utenti

<ComVisible(True), ProgId("GestioneUtenti.Interface")> _
Public Class [Interface]

    Private _dsUtenti As DataSet = Nothing

    ''' <summary>
    ''' Ultimo errore del componente
    ''' </summary>
    Public Property LastError As String = ""

    ''' <summary>
    ''' Apre i dati della cartella EVOL-STD indicata; False con LastError quando non si leggono
    ''' </summary>
    Public Function Initialize(ByVal strPathEvolStd As String, ByVal strPassword As String) As Boolean
        Try
            _dsUtenti = New DataSet
            _dsUtenti.ReadXml(strPathEvolStd & "UTENTI\GestioneUtenti.mdb")
            If _dsUtenti.Tables.Contains("Programmi") = False Then
                Throw New InvalidDataException("Tabella Programmi assente")
            End If
            Return True
        Catch ex As Exception
            _dsUtenti = Nothing
            Me.LastError = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Tutti i programmi censiti, con le proprietà lette dalle colonne omonime
    ''' </summary>
    Public Function GetAllPrograms() As List(Of Program)
        Dim colProgrammi As New List(Of Program)
        For Each objRow As DataRow In _dsUtenti.Tables("Programmi").Rows
            Dim objProgram As New Program
            For Each objColonna As DataColumn In objRow.Table.Columns
                If objRow.IsNull(objColonna) = False Then
                    Dim objProprieta = GetType(Program).GetProperty(objColonna.ColumnName)
                    objProprieta.SetValue(objProgram, Convert.ChangeType(objRow(objColonna), objProprieta.PropertyType, Globalization.CultureInfo.InvariantCulture))
                End If
            Next
            colProgrammi.Add(objProgram)
        Next
        Return colProgrammi
    End Function

    ''' <summary>
    ''' Tutti gli utenti censiti
    ''' </summary>
    Public Function GetAllUsers() As List(Of Utente)
        Dim colUtenti As New List(Of Utente)
        If _dsUtenti.Tables.Contains("Utenti") Then
            For Each objRow As DataRow In _dsUtenti.Tables("Utenti").Rows
                colUtenti.Add(New Utente With {.Name = CStr(objRow("Name"))})
            Next
        End If
        Return colUtenti
    End Function

    ''' <summary>
    ''' 1 per un utente con sessioni aperte, 0 altrimenti. strTipix riceve una prima riga con il
    ''' nome dell'utente e poi una riga per tabella in uso, separate da CRLF.
    ''' </summary>
    Public Function UserActive(ByVal strName As String, ByRef strTipix As String) As Integer
        strTipix = ""
        If _dsUtenti.Tables.Contains("Sessioni") = False Then
            Return 0
        End If
        Dim colRighe As New List(Of String)
        For Each objRow As DataRow In _dsUtenti.Tables("Sessioni").Rows
            If CStr(objRow("Utente")) = strName Then
                colRighe.Add(CStr(objRow("Tabella")))
            End If
        Next
        If colRighe.Count = 0 Then
            Return 0
        End If
        colRighe.Insert(0, strName)
        strTipix = String.Join(vbCrLf, colRighe)
        Return 1
    End Function

End Class

''' <summary>
''' Utente censito in Gestione Utenti
''' </summary>
Public Class Utente
    Public Property Name As String = ""
End Class
