' Keeps the addresses, ports and credentials for reaching a store server and a corporate server,
' and saves them as an XML settings file. The constructor sets defaults and chooses the file path.
' When that file exists, it loads each value through GetElement. CreateFile sets the same
' properties and rewrites the file. Assigning a non-blank StoreServerComputer resolves it through
' GetIPAddress into StoreServerIP, so the address follows the name wherever the name is set.
Imports System.IO
Imports System.Net

<ComClass(EnterpriseSettings.ClassId, EnterpriseSettings.InterfaceId, EnterpriseSettings.EventsId)> _
Public Class EnterpriseSettings
    Public Const ClassId As String = "11452daf-6dc6-4c79-917f-93ed9227fe14"
    Public Const InterfaceId As String = "cfb4463a-9ff1-4a6c-8ddd-4c32e182543b"
    Public Const EventsId As String = "caa1b31e-7128-4396-a346-54628cadf8da"

    Private SettingsFileName As String
    ''' <summary>
    ''' Field initializers run before the constructor body, so this folder of the running assembly
    ''' is already known when the constructor builds the default settings file path.
    ''' </summary>
    Private myPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
    Sub New()
        'Create a new Enterprise Settings object that depends on a text file
        StoreServerComputer = ""
        StorePort = "7597"
        CorpServerIP = ""
        CorpPort = "7597"
        UserName = ""
        Password = ""
        SC = ""

        'If the Development Machine flag is set, use the DEV settings,
        'If not, use the settings file in the application folder
        If File.Exists("C:\Extreme\DevelopmentMachine.dat") Then
            SettingsFileName = "C:\Extreme\FenvoTiaSettings.dat"
        Else
            SettingsFileName = myPath & "\EPOSClientSettings.dat"
        End If

        ' Without a settings file the object keeps the defaults above, and StoreServerIP stays
        ' Nothing because the blank StoreServerComputer never triggers a lookup.
        If SettingsExist() Then
            'Load the data from the settings file into this object
            Dim myXmlRoot As Xml.Linq.XElement
            Using SettingsFile = New StreamReader(SettingsFileName)
                ' XElement.Load throws on a malformed document and nothing here catches it, so a
                ' corrupt settings file makes construction itself fail.
                myXmlRoot = Xml.Linq.XElement.Load(SettingsFile)
                SettingsFile.Close()
            End Using
            ' The defaults above only last when no file exists: once a file is loaded every value
            ' comes from GetElement, so a file with no CorpPort element leaves CorpPort as ""
            ' rather than 7597.
            CorpServerIP = GetElement(myXmlRoot, "CorpServerIP")
            StoreServerComputer = GetElement(myXmlRoot, "StoreServerComputer")
            StorePort = GetElement(myXmlRoot, "StorePort")
            UserName = GetElement(myXmlRoot, "UserName")
            Password = GetElement(myXmlRoot, "Password")
            SC = GetElement(myXmlRoot, "SC")
            CorpPort = GetElement(myXmlRoot, "CorpPort")
            If Not StoreServerComputer.Trim = "" Then
                StoreServerIP = GetIPAddress(StoreServerComputer.Trim)
            End If
        End If

    End Sub
    Function SettingsExist() As Boolean
        'Returns true if the settings file exists, false if not
        Return File.Exists(SettingsFileName)
    End Function
    ''' <summary>
    ''' Only direct children of the root are searched, and the first element wins when a name
    ''' repeats; an element that is present but empty yields "" just like a missing one.
    ''' </summary>
    Private Function GetElement(ByVal RootElement As Xml.Linq.XElement, ByVal ElementName As String) As String
        'If an XML Element exists return its value, otherwise return a blank string
        Dim myElements = RootElement.Elements(ElementName)
        If myElements.Count = 0 Then
            Return ""
        Else
            Return myElements.First.Value
        End If
    End Function
    ''' <summary>
    ''' The properties are updated before the write is tried, so on a False result this object holds
    ''' the new values while the file still holds the old ones, or there is no file.
    ''' </summary>
    Public Function CreateFile(ByVal CorpServerIP As String, ByVal CorpPort As String,
                               ByVal StoreServer As String, ByVal StorePort As String,
                               ByVal UserName As String, ByVal Password As String,
                               ByVal SC As String) As Boolean
        'Takes elements as arguments and stores them in the settings file
        'then sets the corresponding properties
        Me.CorpServerIP = CorpServerIP
        Me.CorpPort = CorpPort
        ' StoreServer must not be Nothing: the setter calls Trim on it before the Try, so Nothing
        ' throws instead of returning False.
        Me.StoreServerComputer = StoreServer
        Me.StorePort = StorePort
        Me.UserName = UserName
        Me.Password = Password
        Me.SC = SC
        If Not StoreServerComputer.Trim = "" Then
            StoreServerIP = GetIPAddress(StoreServerComputer.Trim)
        End If
        Try
            Dim SettingsXML As Xml.Linq.XDocument =
                New Xml.Linq.XDocument(
                    New Xml.Linq.XElement("Settings",
                                        New Xml.Linq.XElement("CorpServerIP", CorpServerIP),
                                        New Xml.Linq.XElement("CorpPort", CorpPort),
                                        New Xml.Linq.XElement("StoreServerComputer", StoreServerComputer),
                                        New Xml.Linq.XElement("StorePort", StorePort),
                                        New Xml.Linq.XElement("UserName", UserName),
                                        New Xml.Linq.XElement("Password", Password),
                                        New Xml.Linq.XElement("SC", SC)))

            ' False for the append flag replaces any existing file, so it holds exactly the seven
            ' values written here.
            Using SettingsFile As StreamWriter = New StreamWriter(SettingsFileName, False)
                SettingsFile.Write(SettingsXML.ToString)
                SettingsFile.Close()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the first IPv4 (InterNetwork) address in the host entry, so a host that resolves to
    ''' both an IPv6 and an IPv4 address gives the IPv4 one. It returns "" both when no address is
    ''' IPv4 and when the lookup throws, so callers cannot tell those cases apart.
    ''' </summary>
    Function GetIPAddress(ByVal Host As String) As String
        'Returns an IP Address from a Domain name or if passed an IP Address simply returns the same
        Try
            For Each address As IPAddress In Dns.GetHostEntry(Host).AddressList
                If address.AddressFamily.ToString() = "InterNetwork" Then
                    Return address.ToString()
                End If
            Next
            Return ""
        Catch
            Return ""
        End Try
    End Function
    Private m_StoreServerComputer As String
    Public Property StoreServerComputer As String
        Get
            Return m_StoreServerComputer
        End Get
        Set(value As String)
            m_StoreServerComputer = value
            'If a store server has been entered set the IP 
            If Not StoreServerComputer.Trim = "" Then
                StoreServerIP = GetIPAddress(StoreServerComputer.Trim)
            End If
        End Set
    End Property
    Private m_StorePort As String
    Public Property StorePort As String
        Get
            Return m_StorePort
        End Get
        Set(value As String)
            m_StorePort = value
        End Set
    End Property
    Private m_UserName As String
    Public Property UserName As String
        Get
            Return m_UserName
        End Get
        Set(value As String)
            m_UserName = value
        End Set
    End Property
    Private m_Password As String
    Public Property Password As String
        Get
            Return m_Password
        End Get
        Set(value As String)
            m_Password = value
        End Set
    End Property
    Private m_SC As String
    Public Property SC As String
        Get
            Return m_SC
        End Get
        Set(value As String)
            m_SC = value
        End Set
    End Property
    Private m_CorpServerIP As String
    Public Property CorpServerIP As String
        Get
            Return m_CorpServerIP
        End Get
        Set(value As String)
            m_CorpServerIP = value
        End Set
    End Property
    Private m_StoreServerIP As String
    Public Property StoreServerIP As String
        Get
            Return m_StoreServerIP
        End Get
        Set(value As String)
            m_StoreServerIP = value
        End Set
    End Property
    Private mCorpPort As String
    Public Property CorpPort As String
        Get
            Return mCorpPort
        End Get
        Set(value As String)
            mCorpPort = value
        End Set
    End Property

End Class
