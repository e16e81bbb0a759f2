' Gathers the folder paths the WELROLOR programs use from the .NET special-folder lookup,
' environment variables and the registry's Common Documents entry, and builds the product's
' config, log and license folders from them. CheckWELROLORPath creates those folders through the
' same path properties, so a subfolder name changed in one place must match the other. Shared
' helpers also list drives by type, compare a file's version resource against a minimum, read a
' file's version string, and add or replace an access rule on a folder. Every property and
' function is Shared, and the class keeps no fields.
Imports System.ComponentModel
Imports System.IO
Imports System.Security.AccessControl
Imports Microsoft.Win32

<CategoryAttribute("Allgemeine Pfade")> _
<DescriptionAttribute("Helfer für Pfade und Dateien")> _
Public Class clsPath
    ''' <summary>
    ''' Result of CheckFileVersion: OK (-1) when all four version parts match exactly,
    ''' NichtVorhanden (0) when the file is missing; Neuer and Aelter come from the first part that
    ''' differs.
    ''' </summary>
    Public Enum eFileState
        OK = -1
        NichtVorhanden = 0
        FalscheVersion = 1
        Aelter = 2
        Neuer = 3
    End Enum

    <DescriptionAttribute("Erhalten des Profilpfades des aktuellen Benutzers")> _
    Public Shared ReadOnly Property UserProfile() As String
        Get
            Return Environment.GetEnvironmentVariable("UserProfile")
        End Get
    End Property


    <DescriptionAttribute("Erhalten des APPData\Roaming Pfades, des aktuellen Benutzers")> _
    Public Shared ReadOnly Property AppData() As String
        Get
            ' Starts as "" so that a lookup that throws returns an empty string instead of the
            ' exception; an unset variable still yields Nothing.
            Dim pPath As String = ""
            Try
                pPath = Environment.GetEnvironmentVariable("APPDATA")
            Catch ex As Exception
            End Try
            Return pPath
        End Get
    End Property

    <DescriptionAttribute("Erhalten des APPData\Local Pfades, des aktuellen Benutzers")> _
    Public Shared ReadOnly Property AppDataLocal() As String
        Get
            Dim pPath As String = ""
            Try
                pPath = Environment.GetEnvironmentVariable("LOCALAPPDATA")
                ' VB's = treats Nothing as equal to "", so the roaming AppData folder is used both
                ' when LOCALAPPDATA is unset and when it is empty.
                If pPath = "" Then
                    pPath = AppData
                End If
                Return pPath
            Catch ex As Exception
                ' Same fallback when the lookup threw before pPath was filled.
                If pPath = "" Then
                    pPath = AppData
                End If
            End Try
            Return pPath
        End Get
    End Property

    <CategoryAttribute("Allgemeine Pfade")> _
    <DescriptionAttribute("Erhalten des Ordners Gemeinsame Programmdateien")> _
    Public Shared ReadOnly Property GemeinsameProgrammdateien() As String
        Get
            ' Where the folder lookup has none (Mono), Windows' environment variable names the same folder.
            Dim sPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles)
            If sPath = "" Then sPath = Environment.GetEnvironmentVariable("CommonProgramFiles")
            Return sPath
        End Get
    End Property

    <CategoryAttribute("Allgemeine Pfade")> _
    <DescriptionAttribute("Erhalten des Ordners Gemeinsame Anwendungsdaten")> _
    Public Shared ReadOnly Property GemeinsameAnwendungsdaten() As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        End Get
    End Property
    <CategoryAttribute("Allgemeine Pfade")> _
    <DescriptionAttribute("Erhalten des Ordners Anwendungsdaten des aktuellen Benutzers")> _
    Public Shared ReadOnly Property UserAnwendungsdaten() As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        End Get
    End Property

    <CategoryAttribute("Allgemeine Pfade")> _
    <DescriptionAttribute("Erhalten des Desktops des aktuellen Benutzers")> _
    Public Shared ReadOnly Property Desktop() As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        End Get
    End Property

    <CategoryAttribute("Allgemeine Pfade")> _
    <DescriptionAttribute("Erhalten des Ordners Anwendungsdaten des aktuellen Benutzers")> _
    Public Shared ReadOnly Property UsersAnwendungsdaten() As String
        Get
            ' This is the local, non-roaming folder, unlike the roaming UserAnwendungsdaten above.
            ' WELROLORUserConfigFolder is built on this same folder.
            Return Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        End Get
    End Property

    <CategoryAttribute("Allgemeine Pfade")> _
    <DescriptionAttribute("Erhalten des Ordners Programmfiles des aktuellen Benutzers")> _
    Public Shared ReadOnly Property ProgrammFiles() As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        End Get
    End Property

    <CategoryAttribute("Allgemeine Pfade")> _
    <DescriptionAttribute("Erhalten des Ordners Programmfiles des aktuellen Benutzers")> _
    Public Shared ReadOnly Property ProgrammFilesX86() As String
        Get
            Dim s_Programfile As String = ""
            s_Programfile = Environment.GetEnvironmentVariable("ProgramFiles(x86)")
            ' ProgramFiles(x86) is defined only on 64-bit Windows; when it is Nothing or empty,
            ' the result equals ProgrammFiles.
            If Not s_Programfile Is Nothing Then
                If s_Programfile.Length = 0 Then
                    s_Programfile = ProgrammFiles
                End If
            Else
                s_Programfile = ProgrammFiles
            End If
            Return s_Programfile
        End Get
    End Property

    <CategoryAttribute("Allgemeine Pfade")> _
    <DescriptionAttribute("Erhalten des Ordners System des aktuellen Benutzers")> _
    Public Shared ReadOnly Property SystemOrdner() As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.System)
        End Get
    End Property


    <CategoryAttribute("Allgemeine Pfade")> _
    <DescriptionAttribute("Erhalten des Ordners System des aktuellen Benutzers")> _
    Public Shared ReadOnly Property SystemOrdnerX64() As String
        Get
            ' SysWOW64 under the Windows folder exists only on 64-bit Windows; there it is
            ' returned, otherwise the regular System folder is.
            If Directory.Exists(Environment.GetEnvironmentVariable("Windir") & "\SysWOW64") Then
                Return Environment.GetEnvironmentVariable("Windir") & "\SysWOW64"
            Else
                Return Environment.GetFolderPath(Environment.SpecialFolder.System)
            End If
        End Get
    End Property

    <CategoryAttribute("Allgemeine Pfade")> _
    <DescriptionAttribute("Erhalten des WELROLOR Konfigurationsordner für alle Benutzer")> _
    Public Shared ReadOnly Property WELROLORGemeinsamConfigFolder()
        Get
            ' Shared documents folder plus \WELROLOR; the Log folder lives inside it.
            Return GemeinsameDokumente & "\WELROLOR"
        End Get
    End Property

    Public Shared ReadOnly Property GemeinsameDokumente()
        Get
            ' Reads the per-machine Common Documents value from the Explorer Shell Folders key in
            ' HKLM. The property has no As clause, so it returns Object, and the & concatenations
            ' in the properties built on it turn it into a string.
            Return Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders").GetValue("Common Documents")
        End Get
    End Property

    <CategoryAttribute("Allgemeine Pfade")> _
    <DescriptionAttribute("Erhalten des WELROLOR Konfigurationsordner für angemeldeten Benutzer")> _
    Public Shared ReadOnly Property WELROLORUserConfigFolder()
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\WELROLOR"
        End Get
    End Property

    Public Shared ReadOnly Property WELROLORLicensePath()
        Get
            ' A sibling of the WELROLOR config folder, named "WELROLOR Data", in the shared
            ' documents.
            Return GemeinsameDokumente & "\WELROLOR Data"
        End Get
    End Property
    Public Shared ReadOnly Property WELROLORLog As String
        Get
            ' Must stay equal to the path CheckWELROLORPath creates, which spells it out again.
            Return GemeinsameDokumente & "\WELROLOR\Log"
        End Get
    End Property
    Public Shared ReadOnly Property Temp() As String
        Get
            Return Path.GetTempPath()
        End Get
        
    End Property


    <CategoryAttribute("Allgemeine Pfade")> _
        <DescriptionAttribute("Erstellen von sämtlichen Pfaden für WELROLOR Programme")> _
    Public Shared Function CheckWELROLORPath() As Boolean

        ' One flag per folder group; each becomes True once its folder exists, whether it was just
        ' created or already there.
        Dim pAllgemeinConfigFolder As Boolean = False
        Dim pProgramConfigFolder As Boolean = False
        Dim pLogConfigFolder As Boolean = False

        Try

            If Directory.Exists(GemeinsameProgrammdateien) = True Then
                If Directory.Exists(WELROLORGemeinsamConfigFolder) = False Then
                    Directory.CreateDirectory(WELROLORGemeinsamConfigFolder)
                    pAllgemeinConfigFolder = True
                Else
                    pAllgemeinConfigFolder = True
                End If
            Else
                ' The inner exception's message carries only the numeric code, which lets callers
                ' tell this step apart from the per-user step (code ending in 2).
                Throw New Exception("Gemeinsame Programmdateien Ordner kann nicht ermittelt werden!", New Exception("100900000001"))
            End If

            ' Per-user config folder under the local application data folder.
            If Directory.Exists(UsersAnwendungsdaten) = True Then
                If Directory.Exists(WELROLORUserConfigFolder) = False Then
                    Directory.CreateDirectory(WELROLORUserConfigFolder)
                    pProgramConfigFolder = True
                Else
                    pProgramConfigFolder = True
                End If
            Else
                Throw New Exception("Gemeinsame Programmdateien Ordner kann nicht ermittelt werden!", New Exception("100900000002"))
            End If

            ' Unlike the two steps above, a missing shared documents folder does not throw here:
            ' the log folder is skipped and pLogConfigFolder stays False.
            If Directory.Exists(GemeinsameDokumente) = True Then
                If Directory.Exists(GemeinsameDokumente & "\WELROLOR\Log") = False Then
                    ' CreateDirectory also creates a missing WELROLOR parent, so this step does
                    ' not depend on the shared config folder created above.
                    Directory.CreateDirectory(GemeinsameDokumente & "\WELROLOR\Log")
                    pLogConfigFolder = True
                Else
                    pLogConfigFolder = True
                End If
            End If

            ' No flag is set for this folder, so it does not affect the return value.
            If Directory.Exists(WELROLORLicensePath) = False Then
                Directory.CreateDirectory(WELROLORLicensePath)
            End If

        Catch ex As DirectoryNotFoundException
            ' Both handlers rethrow, so any failure from CreateDirectory or the explicit throws
            ' reaches the caller instead of a Boolean result.
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try

        ' True only when all three folder groups exist. Example: with the shared documents folder
        ' missing, the result is True And True And False = False.
        Return pProgramConfigFolder And pAllgemeinConfigFolder And pLogConfigFolder

    End Function

    <DescriptionAttribute("Erhalten aller Netzwerklaufwerke")> _
     Public Shared Function GetNetworkHDD() As DriveInfo()
        Try
            ' DriveType.Network is passed explicitly, because the default filter would return
            ' every drive.
            Return GetDrives(DriveType.Network)
        Catch ex As Exception
            Throw ex
        Finally

        End Try
    End Function

    <DescriptionAttribute("Erhalten aller Laufwerke des angegebenen Typs")> _
      Public Shared Function GetDrives(Optional ByVal Drivetype As DriveType = DriveType.Unknown) As DriveInfo()
        Dim pAllDrives As System.Collections.ArrayList = Nothing
        Dim pSearchdir As DriveInfo
        Try
            ' The result holds the drives of the given type, all drives for the default. The Finally
            ' block makes sure an empty array, never Nothing, comes back when there are none.
            For Each pSearchdir In DriveInfo.GetDrives
                ' DriveType.Unknown doubles as "no filter": with it every drive matches, so drives
                ' actually reported as Unknown cannot be selected on their own.
                If pSearchdir.DriveType = Drivetype Or Drivetype = DriveType.Unknown Then
                    If pAllDrives Is Nothing Then
                        pAllDrives = New System.Collections.ArrayList
                    End If
                    pAllDrives.Add(pSearchdir)
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            If pAllDrives Is Nothing Then
                pAllDrives = New ArrayList
            End If
        End Try
        ' Passing the element type yields a typed DriveInfo() array rather than Object().
        Return pAllDrives.ToArray(GetType(DriveInfo))
    End Function

    <DescriptionAttribute("Prüfen der Versionsnummer einer Datei")> _
    Public Shared Function CheckFileVersion(ByVal Datei As String, ByVal minMajor As Integer, ByVal minMinor As Integer, ByVal minRevisor As Integer, ByVal minPrivate As Integer) As eFileState
        Dim pFileInfo As System.IO.FileInfo = Nothing
        Dim pFound As Boolean = False

        Dim pVInfo As System.Diagnostics.FileVersionInfo
        Dim pFileName As String = ""
        ' NichtVorhanden stays the result for a missing file. The part states start as Aelter, but
        ' once the file is found each comparison covers =, > and <, so all four are overwritten.
        Dim pret As eFileState = eFileState.NichtVorhanden
        Dim pStatePrivate As eFileState = eFileState.Aelter
        Dim pStateRevisor As eFileState = eFileState.Aelter
        Dim pStateMinor As eFileState = eFileState.Aelter
        Dim pStateMajor As eFileState = eFileState.Aelter
        Try
            pFileName = Datei
            pFileInfo = New System.IO.FileInfo(pFileName)
            If pFileInfo.Exists = True Then
                pFound = True
                pVInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(pFileInfo.FullName)
                'Versionsnummern prüfen!
                'privater Part
                If minPrivate = pVInfo.FilePrivatePart Then
                    pStatePrivate = eFileState.OK
                Else
                    ' Neuer means the requested minimum is above the file's part, so the file is
                    ' older than asked for; Aelter means the file's part is above the minimum. The
                    ' other three parts use the same mapping.
                    If minPrivate > pVInfo.FilePrivatePart Then
                        'neuer
                        pStatePrivate = eFileState.Neuer
                    Else
                        If minPrivate < pVInfo.FilePrivatePart Then
                            pStatePrivate = eFileState.Aelter
                        End If
                    End If

                End If


                'Revisor
                If minRevisor = pVInfo.FileBuildPart Then
                    ' minRevisor is compared with the third part, the build number.
                    pStateRevisor = eFileState.OK
                Else
                    If minRevisor > pVInfo.FileBuildPart Then
                        'neuer
                        pStateRevisor = eFileState.Neuer
                    Else
                        If minRevisor < pVInfo.FileBuildPart Then
                            pStateRevisor = eFileState.Aelter
                        End If
                    End If

                End If
                'Minor
                If minMinor = pVInfo.FileMinorPart Then
                    pStateMinor = eFileState.OK
                Else
                    If minMinor > pVInfo.FileMinorPart Then
                        'neuer
                        pStateMinor = eFileState.Neuer
                    Else
                        If minMinor < pVInfo.FileMinorPart Then
                            pStateMinor = eFileState.Aelter
                        End If
                    End If

                End If

                'Major
                If minMajor = pVInfo.FileMajorPart Then
                    pStateMajor = eFileState.OK
                Else
                    If minMajor > pVInfo.FileMajorPart Then
                        'neuer
                        pStateMajor = eFileState.Neuer
                    Else
                        If minMajor < pVInfo.FileMajorPart Then
                            pStateMajor = eFileState.Aelter
                        End If
                    End If

                End If

                If pStateMajor = eFileState.Neuer Then
                    pret = eFileState.Neuer
                Else
                    If pStateMajor = eFileState.Aelter Then
                        pret = eFileState.Aelter
                    Else
                        If pStateMinor = eFileState.Neuer Then
                            pret = eFileState.Neuer
                        Else
                            If pStateMinor = eFileState.Aelter Then
                                pret = eFileState.Aelter
                            Else
                                If pStateRevisor = eFileState.Neuer Then
                                    pret = eFileState.Neuer
                                Else
                                    If pStateRevisor = eFileState.Aelter Then
                                        pret = eFileState.Aelter
                                    Else
                                        If pStatePrivate = eFileState.Neuer Then
                                            pret = eFileState.Neuer
                                        Else
                                            If pStatePrivate = eFileState.Aelter Then
                                                pret = eFileState.Aelter
                                            Else
                                                pret = eFileState.OK
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' Missing file: NichtVorhanden (0) is returned without reading any version.
                Return pret
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return pret

    End Function


    <DescriptionAttribute("Ermitteln der Dateiversion, der übergebenen Datei")> _
    Public Shared Function GetFileVersion(ByVal sFile As String) As String

        Dim pVInfo As System.Diagnostics.FileVersionInfo = Nothing
        Dim pFileInfo As System.IO.FileInfo

        pFileInfo = New System.IO.FileInfo(sFile)
        If pFileInfo.Exists = True Then
            pVInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(pFileInfo.FullName)
        End If
        ' pVInfo stays Nothing when the file is missing, which yields the "-1" marker; for an
        ' existing file the FileVersion string is returned as read.
        If Not pVInfo Is Nothing Then
            Return pVInfo.FileVersion
        End If

        Return "-1"
    End Function

    <DescriptionAttribute("Setzten von Rechten auf einem Ordner")> _
        Public Shared Function SetDirectoryRights(ByVal Path As String, ByVal User As String, ByVal FileSystemRight As FileSystemRights, ByVal AccessControlType As AccessControlType, Optional ByVal AddRule As Boolean = True) As Boolean

        ' Fails before the ACL is touched; the inner exception's message carries the code
        ' 100900001.
        If Directory.Exists(Path) = False Then
            Throw New Exception("Pfad nicht existent, oder es bestehen nicht die Rechte um auf diesen zuzugreifen.", New Exception(CStr(100900001)))
        End If

        Dim pDirInfo As New System.IO.DirectoryInfo(Path)

        ' Changes are made to this in-memory security descriptor and take effect only when
        ' SetAccessControl writes it back below.
        Dim pdc = pDirInfo.GetAccessControl
        Dim pdrule As FileSystemAccessRule

        ' With AddRule False, every rule whose account name equals User, ignoring case, is removed
        ' first, so the new rule replaces those rules instead of adding to them. Explicit and
        ' inherited rules are both listed, with identities as NTAccount names.
        If AddRule = False Then
            For Each pdrule In pdc.GetAccessRules(True, True, GetType(System.Security.Principal.NTAccount))
                If pdrule.IdentityReference.Value.ToLower = LCase(User) Then
                    pdc.RemoveAccessRule(pdrule)
                End If
            Next
        End If

        ' ContainerInherit with InheritOnly: the rule passes to subfolders but does not apply to
        ' this folder itself or to the files in it.
        pdrule = New FileSystemAccessRule(User, FileSystemRight, System.Security.AccessControl.InheritanceFlags.ContainerInherit, System.Security.AccessControl.PropagationFlags.InheritOnly, AccessControlType)
        pdc.AddAccessRule(pdrule)

        Try
            ' Returns True on success; any failure is rethrown, so False is never returned.
            pDirInfo.SetAccessControl(pdc)
            Return True
        Catch exc As Exception
            Throw exc
        End Try


    End Function

End Class
