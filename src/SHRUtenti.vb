' Wraps the late-bound COM component "GestioneUtenti.Interface" to list installed programs and
' active users. Each public function first calls _UtentiInizialize, which creates the COM object
' and opens it on the folder derived from the drive argument. It then makes one call on the object
' and always hands it to _UtentiDispose before returning. Failures are not thrown: they set Esito
' to False on the caller's RisultatoOperazione, add a message built by _LeggiRisorsa to LogEsito,
' and return Nothing instead of an empty collection.
Option Explicit On
Imports System.IO
Imports System.Runtime.InteropServices

Imports Its.Framework.Base

Friend Class SHRUtenti

    ''' <summary>
    ''' The private constructor stops instantiation, since every member is Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Restituisce l'elenco completo dei programmi censiti sul server
    ''' </summary>
    ''' <returns>List(Of Pres_Utenti.Program)</returns>
    Friend Shared Function UtentiGetAllPrograms(ByRef objResult As RisultatoOperazione, ByVal strDriveProc As String, Optional ByVal colKeyProgramFilter As List(Of String) = Nothing) As List(Of Pres_Utenti.Program)


        Dim Programmi As List(Of Pres_Utenti.Program) = Nothing
        Dim itemAllProc As Object
        Dim itemProc As Object = Nothing
        Dim objUtentiInterface As Object = Nothing

        Dim blnUtentiInitOK As Boolean

        ' The interface object is passed ByRef, so it may come back set even when initialization
        ' fails, for example when the database file is missing. That is why it is disposed on the
        ' failure path too.
        blnUtentiInitOK = _UtentiInizialize(objUtentiInterface, objResult, strDriveProc) 'used for app

        ' On failure the function returns Nothing, not an empty list, and the reason is already in
        ' objResult.
        If (blnUtentiInitOK = False OrElse objUtentiInterface Is Nothing) Then
            _UtentiDispose(objUtentiInterface)
            Return Programmi
        End If

        Try
            itemAllProc = objUtentiInterface.GetAllPrograms()
        Catch ex As Exception
            objResult.Esito = False
            objResult.LogEsito.Add(_LeggiRisorsa("ErrChiamata", "GestioneUtenti.Interface.GetAllPrograms", ex.Message))
            _UtentiDispose(objUtentiInterface)
            Return Programmi
        End Try

        If itemAllProc Is Nothing Then
            objResult.Esito = False
            ' A Nothing result without an exception is reported through the component's LastError
            ' text.
            objResult.LogEsito.Add(_LeggiRisorsa("ErrChiamata", "GestioneUtenti.Interface.GetAllPrograms", objUtentiInterface.LastError))
            _UtentiDispose(objUtentiInterface)
            Return Programmi
        Else

            Programmi = New List(Of Its.Framework.Base.Pres_Utenti.Program)

            For Each itemProc In itemAllProc

                ' A program is kept if it is neither External nor PathRoot, or if its key is
                ' "GUTE" whatever its flags. "And" evaluates both flags.
                If ((itemProc.External = False And itemProc.PathRoot = False) _
                        OrElse itemProc.Key = "GUTE") Then

                    ' With no filter, every program that passes the check above is kept. With a
                    ' filter, the key must appear in it, and an empty filter keeps nothing.
                    If (colKeyProgramFilter Is Nothing OrElse _
                        (colKeyProgramFilter IsNot Nothing AndAlso colKeyProgramFilter.Contains(itemProc.Key) = True)) Then
                        Programmi.Add(_GetProgram(itemProc))
                    End If

                End If

            Next

            ' Keeps the COM collection reachable until enumeration is complete, ahead of releasing
            ' the interface.
            GC.KeepAlive(itemAllProc)

            _UtentiDispose(objUtentiInterface)

            Return Programmi

        End If

    End Function


    ''' <summary>
    ''' Restituisce l'elenco dei programmi attivi sul server
    ''' </summary>
    ''' <returns>Utenti attivi con le relative tabelle</returns>
    Friend Shared Function UtentiGetAllProgramsActive(ByRef objResult As RisultatoOperazione, ByVal strDriveProc As String) As Generic.Dictionary(Of String, List(Of String))
        Dim UtentiAttivi As Generic.Dictionary(Of String, List(Of String)) = Nothing
        Dim strTipix As String     'In strTipix ci vanno le tabelle tipix del programma 
        Dim Utente As Object
        Dim Utenti As Object = Nothing
        Dim blnUtentiInitOK As Boolean
        Dim objUtentiInterface As Object = Nothing

        blnUtentiInitOK = _UtentiInizialize(objUtentiInterface, objResult, strDriveProc) 'used for app

        If (blnUtentiInitOK = False OrElse objUtentiInterface Is Nothing) Then
            _UtentiDispose(objUtentiInterface)
            Return UtentiAttivi
        End If

        Dim i As Integer
        Dim Tipix() As String

        Try
            ' Every user is enumerated, but only those that UserActive reports as 1 end up in the
            ' dictionary.
            Utenti = objUtentiInterface.GetAllUsers()
        Catch ex As Exception
            objResult.Esito = False
            objResult.LogEsito.Add(_LeggiRisorsa("ErrChiamata", "GestioneUtenti.Interface.GetAllUsers", ex.Message))
            _UtentiDispose(objUtentiInterface)
            Return UtentiAttivi
        End Try


        If Utenti Is Nothing Then
            objResult.Esito = False
            objResult.LogEsito.Add(_LeggiRisorsa("ErrChiamata", "GestioneUtenti.Interface.GetAllUsers", objUtentiInterface.LastError))
            _UtentiDispose(objUtentiInterface)
            Return UtentiAttivi
        Else
            UtentiAttivi = New Generic.Dictionary(Of String, List(Of String))
            For Each Utente In Utenti
                ' Starts at -1 so that if UserActive throws, the user is skipped. Esito becomes
                ' False and the loop goes on with the next user.
                Dim intValido As Integer = -1
                strTipix = ""
                Try
                    ' strTipix is passed by reference and is filled by the component with a
                    ' CRLF-separated list.
                    intValido = objUtentiInterface.UserActive(Utente.Name, strTipix)
                Catch ex As Exception
                    objResult.Esito = False
                    objResult.LogEsito.Add(Utente.Name)
                    objResult.LogEsito.Add(_LeggiRisorsa("ErrChiamata", "GestioneUtenti.Interface.GetAllUsers", ex.Message))
                End Try

                If intValido = 1 Then
                    ' Utente attivo
                    UtentiAttivi.Add(Utente.Name, New List(Of String))

                    ' For example, "X" & vbCrLf & "T1" & vbCrLf & "T2" splits into
                    ' {"X","T1","T2"}, and the loop from index 1 stores T1 and T2. The first
                    ' segment is never added.
                    Tipix = Split(strTipix, vbCrLf)
                    For i = 1 To Tipix.Length - 1
                        UtentiAttivi(Utente.Name).Add(Tipix(i))
                    Next
                End If

            Next

            GC.KeepAlive(Utenti)

            _UtentiDispose(objUtentiInterface)

            Return UtentiAttivi
        End If
    End Function


    ''' <summary>
    ''' A Nothing argument is ignored, and so is an object that is not a COM object. After
    ''' ReleaseComObject the caller must not use the object again.
    ''' </summary>
    Private Shared Sub _UtentiDispose(ByVal objUtentiInterface As Object)
        ' Releases the runtime callable wrapper only for real COM objects; Nothing or a plain .NET
        ' object is left alone.
        If objUtentiInterface Is Nothing Then Exit Sub
        If Marshal.IsComObject(objUtentiInterface) = True Then
            Marshal.ReleaseComObject(objUtentiInterface)
        End If
        objUtentiInterface = Nothing
    End Sub '[Sub UtentiDispose]

    ''' <summary>
    ''' Returns True only after all steps succeed: drive present, object created, database file
    ''' found, Initialize accepted. Each failure writes its own message to objResult.
    ''' </summary>
    Private Shared Function _UtentiInizialize(ByRef objUtentiInterface As Object, ByRef objResult As RisultatoOperazione, ByVal strDrive As String) As Boolean

        ' An empty or Nothing drive is rejected before any COM object is created.
        If String.IsNullOrEmpty(strDrive) = True Then
            objResult.Esito = False
            objResult.LogEsito.Add("Non è stato indicato il drive in cui sono state installate le procedure garlalor")
            Return False
        End If

        'The second param, if passed, is the password of the application
        Dim strUtentiDB As String


        Dim strUtentiPath As String = ""

        Const strAppPassword As String = "APP_PASSWORD_PLACEHOLDER"
        Try
            'Here we create the wrapper to the database
            objUtentiInterface = CreateObject("GestioneUtenti.Interface")
        Catch ex As Exception
            objResult.Esito = False
            objResult.LogEsito.Add(_LeggiRisorsa("ErrCreateObject", "GestioneUtenti.Interface", ex.Message))
            Return False
        End Try

        ' For example, a drive of "G:" gives "G:\EVOL-STD\" and a database path of
        ' "G:\EVOL-STD\UTENTI\GestioneUtenti.mdb". The drive is expected without a trailing
        ' backslash.
        strUtentiPath = String.Format("{0}\EVOL-STD\", strDrive)
        strUtentiDB = String.Format("{0}UTENTI\GestioneUtenti.mdb", strUtentiPath)

        ' Only the existence of the file is checked here; the component itself opens it during
        ' Initialize.
        If File.Exists(strUtentiDB) = False Then
            objResult.Esito = False
            objResult.LogEsito.Add(String.Format("Attenzione, '{0}' non è un percorso di GestioneUtenti valido", strUtentiDB))
            Return False
        End If

        '2007-9-12 It is essential the password, otherwise it will read the OLD database and will be harder to migrate.
        ' Initialize receives the EVOL-STD folder, not the mdb path checked above.
        If (Not objUtentiInterface.Initialize(strUtentiPath, strAppPassword)) Then
            objResult.Esito = False
            objResult.LogEsito.Add(_LeggiRisorsa("ErrChiamata", "GestioneUtenti.Interface.Initialize", objUtentiInterface.LastError))
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Generazione del programma a partire dall'oggetto restituito da GestioneUtenti
    ''' </summary>
    ''' <param name="objItem">Oggetto del programma</param>
    ''' <returns>Programma valorizzato</returns>
    Private Shared Function _GetProgram(ByVal objItem As Object) As Its.Framework.Base.Pres_Utenti.Program
        ' Copies each property of the late-bound item into a typed Program, so callers do not keep
        ' references to COM objects.
        Dim Program As New Pres_Utenti.Program

        ' The "GUTE" program always gets the fixed path "\Utenti". IIf evaluates both branches, so
        ' objItem.Path is still read for it.
        Program.Path = IIf(objItem.Key = "GUTE", "\Utenti", objItem.Path).ToString
        Program.CatLenght = objItem.CatLenght
        Program.CompletePath = objItem.CompletePath
        Program.CreateAppDomain = objItem.CreateAppDomain
        Program.Drive = objItem.Drive
        Program.External = objItem.External
        Program.ID = objItem.ID
        Program.ArchiveDrive = objItem.ArchiveDrive
        Program.DbPrefix = objItem.DbPrefix
        Program.FamilyID = objItem.FamilyID
        Program.FileName = objItem.FileName
        Program.Icon16x16 = objItem.Icon16x16
        Program.Icon24x24 = objItem.Icon24x24
        Program.Key = objItem.Key
        Program.LastError = objItem.LastError
        Program.Name = objItem.Name
        Program.NetProcedure = objItem.NetProcedure
        Program.Old = objItem.Old
        Program.Order = objItem.Order
        Program.Parameters = objItem.Parameters
        Program.PathRoot = objItem.PathRoot
        Program.SectionID = objItem.SectionID
        Program.Show = objItem.Show
        Program.SystemDb = objItem.SystemDb
        Program.Title = objItem.Title
        Program.XmlFile = objItem.XmlFile
        Program.Year = objItem.Year
        Program.LongRel = objItem.LongRel
        Program.Rel = objItem.Rel
        Program.PermEnabled = objItem.PermEnabled

        Return Program

    End Function


    ''' <summary>
    ''' Legge le risorse delle creator
    ''' </summary>
    ''' <param name="strCodiceRisorsa">Stringa della risorsa</param>
    ''' <param name="aParam">Parametri da inserire nella risorsa</param>
    ''' <returns>stringa formattata</returns>
    Friend Shared Function _LeggiRisorsa(ByVal strCodiceRisorsa As String, ByVal ParamArray aParam() As String) As String

        Dim objResourcesManager As System.Resources.ResourceManager = Nothing

        Dim strFileName As String = ""
        Dim strMessaggio As String = ""

        Try
            ' The resource base name is the executing assembly's name followed by ".Resources",
            ' looked up in that same assembly.
            strFileName = Reflection.Assembly.GetExecutingAssembly.GetName.Name & ".Resources"
            objResourcesManager = New System.Resources.ResourceManager(strFileName, System.Reflection.Assembly.GetExecutingAssembly)
        Catch ex As Exception
            Throw New Exception("File " & strFileName & " non trovato", ex)
        End Try

        strMessaggio = objResourcesManager.GetString(strCodiceRisorsa)

        ' A missing or empty resource string is an error, not a silent empty message.
        If String.IsNullOrEmpty(strMessaggio) = True Then
            Throw New Exception("Codice Risorsa " & strCodiceRisorsa & " non trovato")
        End If

        ' Each "#" marks a slot for the next parameter. For example, with "Chiamata # fallita: #"
        ' and parameters ("X","msg"), the split gives {"Chiamata "," fallita: ",""} and the result
        ' is "Chiamata X fallita: msg".
        If strMessaggio.IndexOf("#") > -1 Then

            'Replace tag With value
            '
            Dim aSplit() As String
            Dim i As Integer = 0

            'In aSplit ci va la risorsa splittata secondo il carattere #
            'ES: Se la risorsa è
            ' --> Application BLOCKs #0# :Microsoft Resource Helper for .NET - #1.1.1# - 2008,
            ' --> aSplit ritornerebbe il seguente array {Application BlockS, Microsoft Resource Helper for .NET - 1.1.1.0-2008}
            aSplit = Split(strMessaggio, "#")

            strMessaggio = ""

            ' There must be at least as many "#" as parameters, or aSplit(i) goes out of range. If
            ' there are more "#", the extra segments are dropped.
            For i = 0 To UBound(aParam)
                strMessaggio = String.Format("{0}{1}{2}", strMessaggio, aSplit(i), aParam(i))
            Next
            ' After the loop, i is one past UBound(aParam), so this appends the segment that
            ' follows the last slot. With no parameters, i is 0 and only the first segment is
            ' kept.
            strMessaggio = String.Format("{0}{1}", strMessaggio, aSplit(i))

        End If

        objResourcesManager.ReleaseAllResources()

        Return strMessaggio

    End Function

    ''' <summary>
    ''' Legge la descrizione dell'applicazione dal nameSpace
    ''' </summary>
    ''' <returns>La descrizione dell'applicazione</returns>
    Friend Shared Function _GetDescription() As String

        Dim attrib As System.Reflection.AssemblyDescriptionAttribute
        Dim objAttribute As System.Attribute
        Dim strDescription As String = ""

        objAttribute = System.Attribute.GetCustomAttribute(Reflection.Assembly.GetExecutingAssembly, GetType(System.Reflection.AssemblyDescriptionAttribute))

        ' If the assembly has no AssemblyDescription attribute, the result is an empty string.
        If Not objAttribute Is Nothing Then
            attrib = DirectCast(objAttribute, System.Reflection.AssemblyDescriptionAttribute)
            strDescription = attrib.Description
        End If
        Return strDescription
    End Function
End Class '[Class SHRUtenti]
