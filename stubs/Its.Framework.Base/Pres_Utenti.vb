' Stand-in del framework: Pres_Utenti.Program, il programma censito in Gestione Utenti.

Namespace Pres_Utenti

    <Serializable()> _
    Public Class Program
        Public Property Path As String = ""
        Public Property CatLenght As Integer = 0
        Public Property CompletePath As String = ""
        Public Property CreateAppDomain As Boolean = False
        Public Property Drive As String = ""
        Public Property External As Boolean = False
        Public Property ID As Integer = 0
        Public Property ArchiveDrive As String = ""
        Public Property DbPrefix As String = ""
        Public Property FamilyID As Integer = 0
        Public Property FileName As String = ""
        Public Property Icon16x16 As String = ""
        Public Property Icon24x24 As String = ""
        Public Property Key As String = ""
        Public Property LastError As String = ""
        Public Property Name As String = ""
        Public Property NetProcedure As Boolean = False
        Public Property Old As Boolean = False
        Public Property Order As Integer = 0
        Public Property Parameters As String = ""
        Public Property PathRoot As Boolean = False
        Public Property SectionID As Integer = 0
        Public Property Show As Boolean = False
        Public Property SystemDb As String = ""
        Public Property Title As String = ""
        Public Property XmlFile As String = ""
        Public Property Year As String = ""
        Public Property LongRel As String = ""
        Public Property Rel As String = ""
        Public Property PermEnabled As Boolean = False
    End Class

End Namespace
