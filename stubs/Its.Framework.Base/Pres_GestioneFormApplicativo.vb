' Stand-in del framework: GestioneAppDomain, esecuzione di un metodo dentro un AppDomain.
Imports System.Reflection
Imports System.Security.Policy

Namespace Pres_GestioneFormApplicativo

    Public Class GestioneAppDomain

        ''' <summary>
        ''' Crea un AppDomain con base nella cartella della procedura e il file di configurazione dato
        ''' </summary>
        Public Function Add(ByVal strKey As String, ByVal strFolder As String, ByVal objEvidence As Evidence, ByVal strFileConfig As String, ByVal strTesto As String, ByVal strNome As String) As AppDomain
            Dim objSetup As New AppDomainSetup
            objSetup.ApplicationBase = strFolder
            objSetup.ConfigurationFile = strFileConfig
            objSetup.ApplicationName = If(String.IsNullOrEmpty(strNome), strKey, strNome)
            Return AppDomain.CreateDomain(strKey, objEvidence, objSetup)
        End Function

        ''' <summary>
        ''' Carica la dll dalla cartella, crea la classe e ne chiama il metodo con gli argomenti.
        ''' In un altro AppDomain argomenti e risultato passano per serializzazione.
        ''' </summary>
        Public Function InvokeMethodIntoAppDomain(ByVal objDominio As AppDomain, ByVal strFolder As String, ByVal strDll As String, ByVal strClasse As String, ByVal strMetodo As String, ByVal aArgs() As Object) As Object
            If objDominio Is AppDomain.CurrentDomain Then
                Return InvocatoreAppDomain.Invoca(strFolder, strDll, strClasse, strMetodo, aArgs)
            End If

            Dim objInvocatore As InvocatoreAppDomain = CType(objDominio.CreateInstanceFromAndUnwrap(GetType(InvocatoreAppDomain).Assembly.Location, GetType(InvocatoreAppDomain).FullName), InvocatoreAppDomain)
            Return objInvocatore.InvocaNelDominio(strFolder, strDll, strClasse, strMetodo, aArgs)
        End Function

    End Class

    ''' <summary>
    ''' Creato dentro l'AppDomain di destinazione, vi esegue la chiamata
    ''' </summary>
    Public Class InvocatoreAppDomain
        Inherits MarshalByRefObject

        Public Function InvocaNelDominio(ByVal strFolder As String, ByVal strDll As String, ByVal strClasse As String, ByVal strMetodo As String, ByVal aArgs() As Object) As Object
            Return Invoca(strFolder, strDll, strClasse, strMetodo, aArgs)
        End Function

        Friend Shared Function Invoca(ByVal strFolder As String, ByVal strDll As String, ByVal strClasse As String, ByVal strMetodo As String, ByVal aArgs() As Object) As Object
            Dim objAssembly As Assembly = Assembly.LoadFrom(Path.Combine(strFolder, strDll))
            Dim objIstanza As Object = objAssembly.CreateInstance(strClasse)
            If objIstanza Is Nothing Then
                Throw New TypeLoadException(String.Format("Classe '{0}' non trovata in '{1}'", strClasse, strDll))
            End If
            Dim objMetodo As MethodInfo = objIstanza.GetType.GetMethod(strMetodo)
            If objMetodo Is Nothing Then
                Throw New MissingMethodException(strClasse, strMetodo)
            End If
            Try
                Return objMetodo.Invoke(objIstanza, aArgs)
            Catch ex As TargetInvocationException
                Throw ex.InnerException
            End Try
        End Function
    End Class

End Namespace
