Imports System.Data.SQLite
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Permissions
Imports System.Security.AccessControl
Imports System.Security.Principal

''' <summary>
''' Holds the command-line entry point and the helpers it calls. The module keeps no shared fields,
''' so each helper gets its paths as arguments and acts only through the file system, the registry
''' and the DataDirectorySetup constructor.
''' </summary>
Module Module1


    ''' <summary>
    ''' Reads one command of the form VERB*arguments and runs it. VERB is UPDATE, MOVE or LICENCA,
    ''' and the arguments inside the second part are separated by the "¸" character. The verb match
    ''' is case sensitive, so "update" or any unknown verb matches no case and the program exits
    ''' without doing anything.
    ''' </summary>
    Sub Main()
        Dim naredba As String = String.Empty
        ' Arguments are joined with no separator, so the shell's splitting on spaces is undone
        ' only through the <SPACE> token. For example, the two arguments "UPDATE*1" and "|2"
        ' combine into "UPDATE*1|2", and "MOVE*C:\Old<SPACE>Dir¸D:\Data" becomes "MOVE*C:\Old
        ' Dir¸D:\Data".
        Dim s_Combined As New System.Text.StringBuilder
        For Each s_Component In My.Application.CommandLineArgs
            ' Empty arguments are skipped; appending them would add nothing anyway.
            If s_Component.Length > 0 Then
                ' Each <SPACE> token is turned into a real space before joining, so a path with
                ' spaces survives being passed as a single token.
                s_Combined.Append(s_Component.Replace("<SPACE>", " "))
            End If
        Next s_Component
        ' The joined text is the whole command; from here on it does not matter how the shell
        ' originally split the arguments.
        naredba = s_Combined.ToString()
        ' With no arguments at all the program acts as if called with "UPDATE*0", which reaches
        ' the company-id branch below with the single id 0.
        If naredba.Length = 0 Then
            naredba = "UPDATE*0"
        End If
        ' Only the first two pieces are read. A "*" inside a later path would split it again, and
        ' the extra pieces are ignored.
        Dim Parse As String() = naredba.Split("*".ToCharArray())

        ' Each case reads Parse(1), the argument part after the first "*".
        Select Case Parse(0)
            Case "UPDATE"

                ' Splits the UPDATE arguments on "¸". For example, "UPDATE*1|3" gives {"1|3"}, and
                ' "UPDATE*¸D:\Data" gives {"", "D:\Data"}.
                Dim parametri As String() = Parse(1).Split("¸".ToCharArray())
                If parametri.Length > 0 Then
                    ' A non-empty first parameter is taken as a "|"-separated list of company ids.
                    ' The path form in the second parameter is used only when this first part is
                    ' empty.
                    If parametri(0).Length > 0 Then
                        Dim ids_firmi As String() = parametri(0).Split("|".ToCharArray())
                        ' Ids are handled in the given order. A repeated id such as "2|2" runs the
                        ' setup twice.
                        For i As Integer = 0 To ids_firmi.Length - 1
                            ' CInt throws on a non-numeric id such as "a", and nothing in this
                            ' branch catches it. The instance is dropped at once, so any effect
                            ' comes from the constructor alone.
                            Dim cls As New DataDirectorySetup(CInt(ids_firmi(i)), Nothing)
                            cls = Nothing
                        Next
                    Else
                        ' If the first part is empty and no second part follows (the command
                        ' "UPDATE*"), no setup runs, but the registry flag below is still set.
                        If parametri.Length > 1 Then
                            ' -1 is passed as the id whenever a path is given instead of ids. For
                            ' example, "UPDATE*¸D:\Data" calls the constructor with (-1,
                            ' "D:\Data").
                            Dim cls As New DataDirectorySetup(-1, parametri(1))
                            cls = Nothing
                        End If
                    End If

                    ' After the setup calls, sets the UpdateBaze value to "1" under the
                    ' application's registry key. This happens only where that value already
                    ' exists, so the key is never created here.
                    Try


                        ' Registry.GetValue returns the given default, Nothing, both when the key
                        ' is missing and when the value is missing. A Nothing result therefore
                        ' means there is nothing to update at this location.
                        Dim Vrednost As Object = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Drabera\Fakturiranje\UpdateBaze", "UpdateBaze", Nothing)
                        If Vrednost IsNot Nothing Then
                            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Drabera\Fakturiranje\UpdateBaze", "UpdateBaze", "1")
                            ' Exit Try stops once the native key is updated. The Wow6432Node
                            ' location, where 32-bit programs on 64-bit Windows keep
                            ' HKEY_LOCAL_MACHINE\SOFTWARE entries, is tried only when the native
                            ' value is absent.
                            Exit Try
                        End If

                        ' This second lookup covers an install whose values were written through
                        ' the 32-bit registry view.
                        Vrednost = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Drabera\Fakturiranje\UpdateBaze", "UpdateBaze", Nothing)
                        If Vrednost IsNot Nothing Then
                            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Drabera\Fakturiranje\UpdateBaze", "UpdateBaze", "1")
                        End If
                    Catch ex As Exception
                        ' Registry errors, such as lacking rights to write under
                        ' HKEY_LOCAL_MACHINE, are shown in a message box instead of ending the
                        ' program.
                        MsgBox(ex.Message)
                    Finally
                    End Try
                    ' Leaves Main at once after an UPDATE. Nothing follows the Select Case, so the
                    ' other verbs end the same way.
                    Return
                End If
            Case "MOVE"
                Try
                    ' Parse(1) holds "oldPath¸newDataPath", so "MOVE*C:\Old¸D:\Data" moves files
                    ' from C:\Old into D:\Data. The move runs first because it creates the data
                    ' folder and the numbered company folders that the next call walks. If it
                    ' throws, the fiscal folders are not created.
                    MoveDirektoriji(Parse(1).Split("¸".ToCharArray())(0), Parse(1).Split("¸".ToCharArray())(1))
                    ' Gets the same two arguments as the move, so both act on the same data
                    ' folder.
                    FiskalizacijaDirektoriji(Parse(1).Split("¸".ToCharArray())(0), Parse(1).Split("¸".ToCharArray())(1))
                Catch ex As Exception
                    ' Any file-system, security or registry exception from either step is only
                    ' shown. Files already copied and rules already added stay as they are.
                    MsgBox(ex.Message)
                End Try
            Case "LICENCA"
                Try
                    ' Expects "dataPath¸companyId". For example, "LICENCA*D:\Data¸4" prepares
                    ' D:\Data\4. A missing second part raises IndexOutOfRangeException and a
                    ' non-numeric id raises InvalidCastException; both are caught and shown below.
                    Dim lic_params As String() = Parse(1).Split("¸".ToCharArray())
                    LicencaDirektoriji(lic_params(0), CInt(lic_params(1)))
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

        End Select

    End Sub
    ''' <summary>
    ''' Tells whether User Account Control is on by reading the EnableLUA policy value. Only the
    ''' exact string "1" counts as enabled, and a missing value gives False. An exception is
    ''' swallowed, and the function then ends without a Return and yields the Boolean default,
    ''' False.
    ''' </summary>
    Function UACEnabled() As Boolean
        Try
            ' Reading under HKEY_LOCAL_MACHINE needs no elevation, so this check also works from a
            ' non-elevated process.
            Dim Vrednost As Object = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion\Policies\System", "EnableLUA", Nothing)
            If Vrednost IsNot Nothing Then
                If Vrednost.ToString() = "1" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception

        Finally

        End Try

    End Function



	''' <summary>
	''' Prepares one company's folder under DataPath: the numbered folder, its Baza.db seeded from
	''' the Data\Baza.db template, and the Fiskalizacija, Fiskalizacija\OUT and Fiskalizacija\IN
	''' subfolders. Each one is opened to the built-in Users group with full control. Existing items
	''' are kept, and a repeated call only re-applies the access rules. The Byte result is Nothing,
	''' which is 0, and Main ignores it.
	''' </summary>
	Private Function LicencaDirektoriji(DataPath As String, id_firme As Integer) As Byte
		' Uses the well-known SID for BUILTIN\Users rather than a group name, so the rule resolves
		' on Windows in any display language.
		Dim BuiltinUsers As IdentityReference = New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing)
        ' Paths here mix "/" and "\". Windows path APIs accept both, so DataPath & "/4" and
        ' DataPath & "\4" name the same folder.
        Dim d As DirectoryInfo
        If Not File.Exists(DataPath & "/" & id_firme.ToString()) Then
            ' Directory.CreateDirectory also succeeds when the folder already exists and returns
            ' its DirectoryInfo, so this call does not fail on an existing company folder.
            d = Directory.CreateDirectory(DataPath & "/" & id_firme.ToString())
            ' Setting Normal clears attributes such as ReadOnly or Hidden on the folder.
            d.Attributes = FileAttributes.Normal
            Dim ds As DirectorySecurity = d.GetAccessControl()
            ' ContainerInherit together with ObjectInherit, with PropagationFlags.None, applies
            ' the rule to the folder, its subfolders and its files, including ones created later,
            ' such as the company database and the fiscal folders below.
            ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
            ' AddAccessRule changes only the in-memory security object. The rule takes effect when
            ' SetAccessControl writes it back.
            d.SetAccessControl(ds)
            d = Nothing
        Else
            ' An existing folder has its current access list read, extended and written back, so
            ' its other entries are kept.
            Dim ds As DirectorySecurity = Directory.GetAccessControl(DataPath & "/" & id_firme.ToString())
            ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
            Directory.SetAccessControl(DataPath & "/" & id_firme.ToString(), ds)
            d = Nothing
        End If
        ' The company database is copied only when missing, so an existing company database is
        ' never overwritten. File.Copy throws if DataPath\Data\Baza.db does not exist. That
        ' exception reaches Main's handler before any Fiskalizacija folder is made.
        If Not File.Exists(DataPath & "/" & id_firme.ToString() & "/Baza.db") Then
            File.Copy(DataPath & "\Data\Baza.db", DataPath & "\" & id_firme.ToString() & "\Baza.db")

        End If
            ' The rule is applied whenever the database exists, whether it was copied now or was
            ' already there.
            If File.Exists(DataPath & "\" & id_firme.ToString() & "\Baza.db") Then
                Dim FInfo As New FileInfo(DataPath & "\" & id_firme.ToString() & "\Baza.db")
                ' File.Copy carries the source file's attributes, so a ReadOnly template would
                ' give a ReadOnly copy; Normal clears that.
                FInfo.Attributes = FileAttributes.Normal
                Dim ac As FileSecurity = FInfo.GetAccessControl()
                ' A file rule takes no inheritance flags because only containers pass rules down.
                ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                FInfo.SetAccessControl(ac)
                FInfo = Nothing
            End If
            Dim dFisk As DirectoryInfo
            ' Uses the same create-or-extend pattern as the company folder. A new folder gets the
            ' rule right after creation, and an existing one has it added to its current list.
            If Not Directory.Exists(DataPath & "/" & id_firme.ToString() & "/Fiskalizacija") Then
                dFisk = Directory.CreateDirectory(DataPath & "/" & id_firme.ToString() & "/Fiskalizacija")
                dFisk.Attributes = FileAttributes.Normal
                Dim ds As DirectorySecurity = dFisk.GetAccessControl()
                ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                dFisk.SetAccessControl(ds)
                dFisk = Nothing
            Else
                ' Here the folder is already there, so only the rule is added.
                Dim ds As DirectorySecurity = Directory.GetAccessControl(DataPath & "/" & id_firme.ToString() & "/Fiskalizacija")
                ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Directory.SetAccessControl(DataPath & "/" & id_firme.ToString() & "/Fiskalizacija", ds)
                dFisk = Nothing
            End If
            ' OUT lives inside Fiskalizacija. An OUT folder that already existed gets the rule
            ' added to its own list, whatever its parent carries.
            If Not Directory.Exists(DataPath & "/" & id_firme.ToString() & "/Fiskalizacija/OUT") Then
                dFisk = Directory.CreateDirectory(DataPath & "/" & id_firme.ToString() & "/Fiskalizacija/OUT")
                dFisk.Attributes = FileAttributes.Normal
                Dim ds As DirectorySecurity = dFisk.GetAccessControl()
                ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                dFisk.SetAccessControl(ds)
                dFisk = Nothing
            Else
                Dim ds As DirectorySecurity = Directory.GetAccessControl(DataPath & "/" & id_firme.ToString() & "/Fiskalizacija/OUT")
                ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Directory.SetAccessControl(DataPath & "/" & id_firme.ToString() & "/Fiskalizacija/OUT", ds)
                dFisk = Nothing
            End If
            ' IN is handled exactly like OUT. Between them, these are the only subfolders this
            ' method prepares under Fiskalizacija.
            If Not Directory.Exists(DataPath & "/" & id_firme.ToString() & "/Fiskalizacija/IN") Then
                dFisk = Directory.CreateDirectory(DataPath & "/" & id_firme.ToString() & "/Fiskalizacija/IN")
                dFisk.Attributes = FileAttributes.Normal
                Dim ds As DirectorySecurity = dFisk.GetAccessControl()
                ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                dFisk.SetAccessControl(ds)
                dFisk = Nothing
            Else
                Dim ds As DirectorySecurity = Directory.GetAccessControl(DataPath & "/" & id_firme.ToString() & "/Fiskalizacija/IN")
                ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Directory.SetAccessControl(DataPath & "/" & id_firme.ToString() & "/Fiskalizacija/IN", ds)
                dFisk = Nothing
            End If
            ' Returning Nothing from a Byte function yields 0.
            Return Nothing
    End Function


    ''' <summary>
    ''' Creates Fiskalizacija with OUT and IN directly under DataPath, and then inside each existing
    ''' company folder numbered 1 to 10. Each of these folders, new or already present, gets
    ''' BUILTIN\Users full control with inheritance. Main calls this right after MoveDirektoriji
    ''' with the same two arguments.
    ''' </summary>
    Private Function FiskalizacijaDirektoriji(_StariPutDoBaze As String, DataPath As String) As Byte
        Dim BuiltinUsers As IdentityReference = New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing)
        Dim dFisk As DirectoryInfo
        ' If DataPath itself is missing, CreateDirectory builds it along the way, but this method
        ' adds no rule to DataPath.
        If Not Directory.Exists(DataPath & "/" & "Fiskalizacija") Then
            dFisk = Directory.CreateDirectory(DataPath & "/" & "Fiskalizacija")
            dFisk.Attributes = FileAttributes.Normal
            Dim ds As DirectorySecurity = dFisk.GetAccessControl()
            ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
            dFisk.SetAccessControl(ds)
            dFisk = Nothing
        Else
            ' For an existing top-level fiscal folder, the rule is merged into its current list
            ' rather than replacing it.
            Dim ds As DirectorySecurity = Directory.GetAccessControl(DataPath & "/" & "Fiskalizacija")
            ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
            Directory.SetAccessControl(DataPath & "/" & "Fiskalizacija", ds)
            dFisk = Nothing
        End If
        ' Creates OUT under the top-level fiscal folder, the same way as the company-level OUT in
        ' LicencaDirektoriji.
        If Not Directory.Exists(DataPath & "/" & "Fiskalizacija/OUT") Then
            dFisk = Directory.CreateDirectory(DataPath & "/" & "Fiskalizacija/OUT")
            dFisk.Attributes = FileAttributes.Normal
            Dim ds As DirectorySecurity = dFisk.GetAccessControl()
            ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
            dFisk.SetAccessControl(ds)
            dFisk = Nothing
        Else
            Dim ds As DirectorySecurity = Directory.GetAccessControl(DataPath & "/" & "Fiskalizacija/OUT")
            ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
            Directory.SetAccessControl(DataPath & "/" & "Fiskalizacija/OUT", ds)
            dFisk = Nothing
        End If
        ' Creates IN under the top-level fiscal folder the same way.
        If Not Directory.Exists(DataPath & "/" & "Fiskalizacija/IN") Then
            dFisk = Directory.CreateDirectory(DataPath & "/" & "Fiskalizacija/IN")
            dFisk.Attributes = FileAttributes.Normal
            Dim ds As DirectorySecurity = dFisk.GetAccessControl()
            ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
            dFisk.SetAccessControl(ds)
            dFisk = Nothing
        Else
            Dim ds As DirectorySecurity = Directory.GetAccessControl(DataPath & "/" & "Fiskalizacija/IN")
            ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
            Directory.SetAccessControl(DataPath & "/" & "Fiskalizacija/IN", ds)
            dFisk = Nothing
        End If

        ' Only company ids 1 to 10 are scanned. A folder named 11 or with a non-numeric name is
        ' left alone, and a missing company folder is skipped rather than created.
        For idfirme As Integer = 1 To 10
            If Directory.Exists(DataPath & "/" & idfirme.ToString()) Then
                If Directory.Exists(DataPath & "/" & idfirme.ToString()) AndAlso Not Directory.Exists(DataPath & "/" & idfirme.ToString() & "/Fiskalizacija") Then
                    ' Builds the company's fiscal folder only inside a company folder that already
                    ' exists.
                    dFisk = Directory.CreateDirectory(DataPath & "/" & idfirme.ToString() & "/Fiskalizacija")
                    dFisk.Attributes = FileAttributes.Normal
                    Dim ds As DirectorySecurity = dFisk.GetAccessControl()
                    ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                    dFisk.SetAccessControl(ds)
                    dFisk = Nothing
                Else
                    ' Reached when the company's Fiskalizacija folder already exists, so only its
                    ' access list is extended.
                    Dim ds As DirectorySecurity = Directory.GetAccessControl(DataPath & "/" & idfirme.ToString() & "/Fiskalizacija")
                    ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                    Directory.SetAccessControl(DataPath & "/" & idfirme.ToString() & "/Fiskalizacija", ds)


                    dFisk = Nothing
                End If
                ' The company's OUT folder gets the same treatment as the top-level one.
                If Not Directory.Exists(DataPath & "/" & idfirme.ToString() & "/Fiskalizacija/OUT") Then
                    dFisk = Directory.CreateDirectory(DataPath & "/" & idfirme.ToString() & "/Fiskalizacija/OUT")
                    dFisk.Attributes = FileAttributes.Normal
                    Dim ds As DirectorySecurity = dFisk.GetAccessControl()
                    ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                    dFisk.SetAccessControl(ds)
                    dFisk = Nothing
                Else
                    Dim ds As DirectorySecurity = Directory.GetAccessControl(DataPath & "/" & idfirme.ToString() & "/Fiskalizacija/OUT")
                    ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                    Directory.SetAccessControl(DataPath & "/" & idfirme.ToString() & "/Fiskalizacija/OUT", ds)


                    dFisk = Nothing
                End If
                ' The company's IN folder gets the same treatment as the top-level one.
                If Not Directory.Exists(DataPath & "/" & idfirme.ToString() & "/Fiskalizacija/IN") Then
                    dFisk = Directory.CreateDirectory(DataPath & "/" & idfirme.ToString() & "/Fiskalizacija/IN")
                    dFisk.Attributes = FileAttributes.Normal
                    Dim ds As DirectorySecurity = dFisk.GetAccessControl()
                    ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                    dFisk.SetAccessControl(ds)
                    dFisk = Nothing
                Else
                    Dim ds As DirectorySecurity = Directory.GetAccessControl(DataPath & "/" & idfirme.ToString() & "/Fiskalizacija/IN")
                    ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                    Directory.SetAccessControl(DataPath & "/" & idfirme.ToString() & "/Fiskalizacija/IN", ds)


                    dFisk = Nothing
                End If


            End If
        Next
        ' The result is 0, and Main does not read it.
        Return Nothing

    End Function

	''' <summary>
	''' Moves the application's files from an older location into DataPath without overwriting
	''' anything already there. It then runs DataDirectorySetup for the data folder and each
	''' company, and finally sets the Move and UpdateBaze flags in the registry. With UAC on, each
	''' file is looked for in two VirtualStore folders before the old path; with UAC off, only the
	''' old path is used.
	''' </summary>
	Private Function MoveDirektoriji(_StariPutDoBaze As String, DataPath As String) As Byte

		' With UAC on, Windows redirects writes that a non-elevated program makes under Program
		' Files into this per-user VirtualStore folder. The user's latest files may therefore live
		' here rather than in the old program folder.
		Dim UserPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files\Fakturiranje"
		Dim BuiltinUsers As IdentityReference = New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing)
        Dim Vrednost As Object
        ' Only a newly created DataPath gets the inherited Users rule. An existing DataPath keeps
        ' its current access list, and folders later created under it inherit only what it already
        ' passes down.
        If Not Directory.Exists(DataPath) Then
            Dim d As DirectoryInfo = Directory.CreateDirectory(DataPath)
            d.Attributes = FileAttributes.Normal
            Dim ds As DirectorySecurity = d.GetAccessControl()
            ds.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
            d.SetAccessControl(ds)
            d = Nothing
        End If
        ' With UAC on, the sources are tried in this order: VirtualStore\Program Files, then
        ' VirtualStore\Program Files (x86), then _StariPutDoBaze. The first existing copy wins.
        ' For example, if Baza.db is in both the x86 VirtualStore folder and the old path, the
        ' VirtualStore copy is taken.
        If UACEnabled() = True Then
            '' Data Path

            If Not File.Exists(DataPath & "\Baza.db") Then
                ' Tried first because it holds redirected writes made to a 64-bit Program Files
                ' install.
                If File.Exists(UserPath & "\Baza.db") Then
                    File.Copy(UserPath & "\Baza.db", DataPath & "\Baza.db")
                ElseIf File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\Baza.db") Then
                    File.Copy(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\Baza.db", DataPath & "\Baza.db")
                ElseIf File.Exists(_StariPutDoBaze & "\Baza.db") Then
                    ' The old path is the last resort, used when neither VirtualStore folder has
                    ' the file.
                    File.Copy(_StariPutDoBaze & "\Baza.db", DataPath & "\Baza.db")
                End If
                ' When no source had the file, nothing is copied and DataPath simply stays without
                ' it; no error is raised.
                If File.Exists(DataPath & "\Baza.db") Then
                    Dim FInfo As New FileInfo(DataPath & "\Baza.db")
                    FInfo.Attributes = FileAttributes.Normal
                    Dim ac As FileSecurity = FInfo.GetAccessControl()
                    ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                    FInfo.SetAccessControl(ac)
                    FInfo = Nothing
                End If
            End If

            ' Data\Baza.db is handled like the root database but in its own Data subfolder. That
            ' subfolder is created first because File.Copy does not create missing folders.
            ' LicencaDirektoriji later uses this file as the template for each new company
            ' database.
            If Not File.Exists(DataPath & "\Data\Baza.db") Then
                If Not Directory.Exists(DataPath & "\Data") Then
                    Dim DInfo As DirectoryInfo = Directory.CreateDirectory(DataPath & "\Data")
                    ' The Data folder gets no explicit rule of its own; its access comes from
                    ' whatever DataPath passes down.
                    DInfo.Attributes = FileAttributes.Normal

                End If


                ' Uses the same source order as the root database.
                If File.Exists(UserPath & "\Data\Baza.db") Then
                    File.Copy(UserPath & "\Data\Baza.db", DataPath & "\Data\Baza.db")
                ElseIf File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\Data\Baza.db") Then
                    File.Copy(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\Data\Baza.db", DataPath & "\Data\Baza.db")
                ElseIf File.Exists(_StariPutDoBaze & "\Data\Baza.db") Then
                    File.Copy(_StariPutDoBaze & "\Data\Baza.db", DataPath & "\Data\Baza.db")
                End If
                If File.Exists(DataPath & "\Data\Baza.db") Then
                    Dim FInfo As New FileInfo(DataPath & "\Data\Baza.db")
                    FInfo.Attributes = FileAttributes.Normal
                    Dim ac As FileSecurity = FInfo.GetAccessControl()
                    ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                    FInfo.SetAccessControl(ac)
                    FInfo = Nothing
                End If


            End If
            ' config.xml and the files after it follow the same pattern: copied only if absent,
            ' first source wins, then opened to BUILTIN\Users.
            If Not File.Exists(DataPath & "\config.xml") Then
                If File.Exists(UserPath & "\config.xml") Then
                    File.Copy(UserPath & "\config.xml", DataPath & "\config.xml")
                ElseIf File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\config.xml") Then
                    File.Copy(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\config.xml", DataPath & "\config.xml")
                ElseIf File.Exists(_StariPutDoBaze & "\config.xml") Then
                    File.Copy(_StariPutDoBaze & "\config.xml", DataPath & "\config.xml")
                End If
                If File.Exists(DataPath & "\config.xml") Then
                    Dim FInfo As New FileInfo(DataPath & "\config.xml")
                    FInfo.Attributes = FileAttributes.Normal
                    Dim ac As FileSecurity = FInfo.GetAccessControl()
                    ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                    FInfo.SetAccessControl(ac)
                    FInfo = Nothing
                End If

            End If
            ' Logo.png is copied like any other file; the file type plays no part in the choice of
            ' source.
            If Not File.Exists(DataPath & "\Logo.png") Then
                If File.Exists(UserPath & "\Logo.png") Then
                    File.Copy(UserPath & "\Logo.png", DataPath & "\Logo.png")
                ElseIf File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\Logo.png") Then
                    File.Copy(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\Logo.png", DataPath & "\Logo.png")
                ElseIf File.Exists(_StariPutDoBaze & "\Logo.png") Then
                    File.Copy(_StariPutDoBaze & "\Logo.png", DataPath & "\Logo.png")
                End If
                If File.Exists(DataPath & "\Logo.png") Then
                    Dim FInfo As New FileInfo(DataPath & "\Logo.png")
                    FInfo.Attributes = FileAttributes.Normal
                    Dim ac As FileSecurity = FInfo.GetAccessControl()
                    ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                    FInfo.SetAccessControl(ac)
                    FInfo = Nothing
                End If
            End If
            ' Auti.db sits in DataPath's root, not under Data, so no folder needs creating first.
            If Not File.Exists(DataPath & "\Auti.db") Then
                If File.Exists(UserPath & "\Auti.db") Then
                    File.Copy(UserPath & "\Auti.db", DataPath & "\Auti.db")
                ElseIf File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\Auti.db") Then
                    File.Copy(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\Auti.db", DataPath & "\Auti.db")
                ElseIf File.Exists(_StariPutDoBaze & "\Auti.db") Then
                    File.Copy(_StariPutDoBaze & "\Auti.db", DataPath & "\Auti.db")
                End If
                If File.Exists(DataPath & "\Auti.db") Then
                    Dim FInfo As New FileInfo(DataPath & "\Auti.db")
                    FInfo.Attributes = FileAttributes.Normal
                    Dim ac As FileSecurity = FInfo.GetAccessControl()
                    ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                    FInfo.SetAccessControl(ac)
                    FInfo = Nothing
                End If
            End If
            ' Jezici.sqlite follows the same three-source order as the files before it.
            If Not File.Exists(DataPath & "\Jezici.sqlite") Then
                If File.Exists(UserPath & "\Jezici.sqlite") Then
                    File.Copy(UserPath & "\Jezici.sqlite", DataPath & "\Jezici.sqlite")
                ElseIf File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\Jezici.sqlite") Then
                    File.Copy(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\Jezici.sqlite", DataPath & "\Jezici.sqlite")
                ElseIf File.Exists(_StariPutDoBaze & "\Jezici.sqlite") Then
                    File.Copy(_StariPutDoBaze & "\Jezici.sqlite", DataPath & "\Jezici.sqlite")
                End If
                If File.Exists(DataPath & "\Jezici.sqlite") Then
                    Dim FInfo As New FileInfo(DataPath & "\Jezici.sqlite")
                    FInfo.Attributes = FileAttributes.Normal
                    Dim ac As FileSecurity = FInfo.GetAccessControl()
                    ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                    FInfo.SetAccessControl(ac)
                    FInfo = Nothing
                End If
            End If
            ' Poste.sqlite follows the same three-source order as the files before it.
            If Not File.Exists(DataPath & "\Poste.sqlite") Then
                If File.Exists(UserPath & "\Poste.sqlite") Then
                    File.Copy(UserPath & "\Poste.sqlite", DataPath & "\Poste.sqlite")
                ElseIf File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\Poste.sqlite") Then
                    File.Copy(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\Poste.sqlite", DataPath & "\Poste.sqlite")

                ElseIf File.Exists(_StariPutDoBaze & "\Poste.sqlite") Then
                    File.Copy(_StariPutDoBaze & "\Poste.sqlite", DataPath & "\Poste.sqlite")
                End If
                If File.Exists(DataPath & "\Poste.sqlite") Then
                    Dim FInfo As New FileInfo(DataPath & "\Poste.sqlite")
                    FInfo.Attributes = FileAttributes.Normal
                    Dim ac As FileSecurity = FInfo.GetAccessControl()
                    ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                    FInfo.SetAccessControl(ac)
                    FInfo = Nothing
                End If
            End If
            ' The license file is copied unread. Its content is not checked, so whichever copy is
            ' found first is taken.
            If Not File.Exists(DataPath & "\Licenca.license") Then
                If File.Exists(UserPath & "\Licenca.license") Then
                    File.Copy(UserPath & "\Licenca.license", DataPath & "\Licenca.license")
                ElseIf File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\Licenca.license") Then
                    File.Copy(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\Licenca.license", DataPath & "\Licenca.license")
                ElseIf File.Exists(_StariPutDoBaze & "\Licenca.license") Then
                    File.Copy(_StariPutDoBaze & "\Licenca.license", DataPath & "\Licenca.license")
                End If
                If File.Exists(DataPath & "\Licenca.license") Then
                    Dim FInfo As New FileInfo(DataPath & "\Licenca.license")
                    FInfo.Attributes = FileAttributes.Normal
                    Dim ac As FileSecurity = FInfo.GetAccessControl()
                    ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                    FInfo.SetAccessControl(ac)
                    FInfo = Nothing
                End If
            End If
            ' Company folders 1 to 10 are created only when missing in DataPath and present in at
            ' least one source. A company folder already in DataPath is left untouched, even if
            ' some of its files are missing.
            For idfirme As Integer = 1 To 10
                If Not Directory.Exists(DataPath & "\" & idfirme.ToString()) Then
                    ' Any one of the three sources having the folder is enough; the files inside
                    ' may still come from different sources.
                    If Directory.Exists(_StariPutDoBaze & "\" & idfirme.ToString()) OrElse Directory.Exists(UserPath & "\" & idfirme.ToString()) OrElse Directory.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\" & idfirme.ToString()) Then
                        ' The new company folder gets no explicit rule; its access comes from
                        ' inheritance off DataPath.
                        Directory.CreateDirectory(DataPath & "\" & idfirme.ToString())
                        ' Baza.db, config.xml and Logo.png are each taken from the first source
                        ' that has them, in the same order as before. For example, Baza.db may
                        ' come from VirtualStore while Logo.png comes from the old path.
                        If File.Exists(UserPath & "\" & idfirme.ToString() & "\Baza.db") Then
                            File.Copy(UserPath & "\" & idfirme.ToString() & "\Baza.db", DataPath & "\" & idfirme.ToString() & "\Baza.db")
                        ElseIf File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\" & idfirme.ToString() & "\Baza.db") Then
                            File.Copy(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\" & idfirme.ToString() & "\Baza.db", DataPath & "\" & idfirme.ToString() & "\Baza.db")
                        ElseIf File.Exists(_StariPutDoBaze & "\" & idfirme.ToString() & "\Baza.db") Then
                            File.Copy(_StariPutDoBaze & "\" & idfirme.ToString() & "\Baza.db", DataPath & "\" & idfirme.ToString() & "\Baza.db")
                        End If
                        If File.Exists(DataPath & "\" & idfirme.ToString() & "\Baza.db") Then
                            Dim FInfo As New FileInfo(DataPath & "\" & idfirme.ToString() & "\Baza.db")
                            FInfo.Attributes = FileAttributes.Normal
                            Dim ac As FileSecurity = FInfo.GetAccessControl()
                            ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                            FInfo.SetAccessControl(ac)
                            FInfo = Nothing
                        End If

                        ' A company without its own config.xml in any source is left without one.
                        If File.Exists(UserPath & "\" & idfirme.ToString() & "\config.xml") Then
                            File.Copy(UserPath & "\" & idfirme.ToString() & "\config.xml", DataPath & "\" & idfirme.ToString() & "\config.xml")
                        ElseIf File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\" & idfirme.ToString() & "\config.xml") Then
                            File.Copy(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\" & idfirme.ToString() & "\config.xml", DataPath & "\" & idfirme.ToString() & "\config.xml")
                        ElseIf File.Exists(_StariPutDoBaze & "\" & idfirme.ToString() & "\config.xml") Then
                            File.Copy(_StariPutDoBaze & "\" & idfirme.ToString() & "\config.xml", DataPath & "\" & idfirme.ToString() & "\config.xml")
                        End If
                        If File.Exists(DataPath & "\" & idfirme.ToString() & "\config.xml") Then
                            Dim FInfo As New FileInfo(DataPath & "\" & idfirme.ToString() & "\config.xml")
                            FInfo.Attributes = FileAttributes.Normal
                            Dim ac As FileSecurity = FInfo.GetAccessControl()
                            ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                            FInfo.SetAccessControl(ac)
                            FInfo = Nothing
                        End If

                        ' Logo.png is the last per-company file; other files in the source company
                        ' folders are not copied.
                        If File.Exists(UserPath & "\" & idfirme.ToString() & "\Logo.png") Then
                            File.Copy(UserPath & "\" & idfirme.ToString() & "\Logo.png", DataPath & "\" & idfirme.ToString() & "\Logo.png")
                        ElseIf File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\" & idfirme.ToString() & "\Logo.png") Then
                            File.Copy(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\VirtualStore\Program Files (x86)\Fakturiranje" & "\" & idfirme.ToString() & "\Logo.png", DataPath & "\" & idfirme.ToString() & "\Logo.png")
                        ElseIf File.Exists(_StariPutDoBaze & "\" & idfirme.ToString() & "\Logo.png") Then
                            File.Copy(_StariPutDoBaze & "\" & idfirme.ToString() & "\Logo.png", DataPath & "\" & idfirme.ToString() & "\Logo.png")
                        End If
                        If File.Exists(DataPath & "\" & idfirme.ToString() & "\Logo.png") Then
                            Dim FInfo As New FileInfo(DataPath & "\" & idfirme.ToString() & "\Logo.png")
                            FInfo.Attributes = FileAttributes.Normal
                            Dim ac As FileSecurity = FInfo.GetAccessControl()
                            ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                            FInfo.SetAccessControl(ac)
                            FInfo = Nothing
                        End If

                    End If
                End If
            Next


        Else


            ' With UAC off, writes are not redirected, so the old path is the only source.
            If Not File.Exists(DataPath & "\Baza.db") Then
                ' Rules are applied only to files copied in this run. A file already in DataPath
                ' keeps its access list.
                If File.Exists(_StariPutDoBaze & "\Baza.db") Then
                    File.Copy(_StariPutDoBaze & "\Baza.db", DataPath & "\Baza.db")
                    If File.Exists(_StariPutDoBaze & "\Baza.db") Then
                        Dim FInfo As New FileInfo(DataPath & "\Baza.db")
                        FInfo.Attributes = FileAttributes.Normal
                        Dim ac As FileSecurity = FInfo.GetAccessControl()
                        ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                        FInfo.SetAccessControl(ac)
                        FInfo = Nothing
                    End If
                End If
            End If

            ' The Data subfolder is created before the copy because the copy needs the target
            ' folder to exist.
            If Not File.Exists(DataPath & "\Data\Baza.db") Then
                If Not Directory.Exists(DataPath & "\Data") Then
                    Dim DInfo As DirectoryInfo = Directory.CreateDirectory(DataPath & "\Data")
                    DInfo.Attributes = FileAttributes.Normal
                End If
                If File.Exists(_StariPutDoBaze & "\Data\Baza.db") Then
                    File.Copy(_StariPutDoBaze & "\Data\Baza.db", DataPath & "\Data\Baza.db")
                    If File.Exists(DataPath & "\Data\Baza.db") Then
                        Dim FInfo As New FileInfo(DataPath & "\Data\Baza.db")
                        FInfo.Attributes = FileAttributes.Normal
                        Dim ac As FileSecurity = FInfo.GetAccessControl()
                        ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                        FInfo.SetAccessControl(ac)
                        FInfo = Nothing
                    End If
                End If
            End If
            ' The remaining files below use the same single-source copy followed by the Users
            ' rule.
            If Not File.Exists(DataPath & "\config.xml") Then
                If File.Exists(_StariPutDoBaze & "\config.xml") Then
                    File.Copy(_StariPutDoBaze & "\config.xml", DataPath & "\config.xml")
                    If File.Exists(DataPath & "\config.xml") Then
                        Dim FInfo As New FileInfo(DataPath & "\config.xml")
                        FInfo.Attributes = FileAttributes.Normal
                        Dim ac As FileSecurity = FInfo.GetAccessControl()
                        ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                        FInfo.SetAccessControl(ac)
                        FInfo = Nothing
                    End If
                End If
            End If
            If Not File.Exists(DataPath & "\Logo.png") Then
                If File.Exists(_StariPutDoBaze & "\Logo.png") Then
                    File.Copy(_StariPutDoBaze & "\Logo.png", DataPath & "\Logo.png")
                    If File.Exists(DataPath & "\Logo.png") Then
                        Dim FInfo As New FileInfo(DataPath & "\Logo.png")
                        FInfo.Attributes = FileAttributes.Normal
                        Dim ac As FileSecurity = FInfo.GetAccessControl()
                        ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                        FInfo.SetAccessControl(ac)
                        FInfo = Nothing
                    End If
                End If
            End If
            If Not File.Exists(DataPath & "\Auti.db") Then
                If File.Exists(_StariPutDoBaze & "\Auti.db") Then
                    File.Copy(_StariPutDoBaze & "\Auti.db", DataPath & "\Auti.db")
                    If File.Exists(DataPath & "\Auti.db") Then
                        Dim FInfo As New FileInfo(DataPath & "\Auti.db")
                        FInfo.Attributes = FileAttributes.Normal
                        Dim ac As FileSecurity = FInfo.GetAccessControl()
                        ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                        FInfo.SetAccessControl(ac)
                        FInfo = Nothing
                    End If
                End If
            End If
            If Not File.Exists(DataPath & "\Jezici.sqlite") Then
                If File.Exists(_StariPutDoBaze & "\Jezici.sqlite") Then
                    File.Copy(_StariPutDoBaze & "\Jezici.sqlite", DataPath & "\Jezici.sqlite")
                    If File.Exists(DataPath & "\Jezici.sqlite") Then
                        Dim FInfo As New FileInfo(DataPath & "\Jezici.sqlite")
                        FInfo.Attributes = FileAttributes.Normal
                        Dim ac As FileSecurity = FInfo.GetAccessControl()
                        ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                        FInfo.SetAccessControl(ac)
                        FInfo = Nothing
                    End If
                End If
            End If
            If Not File.Exists(DataPath & "\Poste.sqlite") Then
                If File.Exists(_StariPutDoBaze & "\Poste.sqlite") Then
                    File.Copy(_StariPutDoBaze & "\Poste.sqlite", DataPath & "\Poste.sqlite")
                    If File.Exists(DataPath & "\Poste.sqlite") Then
                        Dim FInfo As New FileInfo(DataPath & "\Poste.sqlite")
                        FInfo.Attributes = FileAttributes.Normal
                        Dim ac As FileSecurity = FInfo.GetAccessControl()
                        ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                        FInfo.SetAccessControl(ac)
                        FInfo = Nothing
                    End If
                End If
            End If
            ' The license file is copied from the old path only, with no check of its content.
            If Not File.Exists(DataPath & "\Licenca.license") Then
                If File.Exists(_StariPutDoBaze & "\Licenca.license") Then
                    File.Copy(_StariPutDoBaze & "\Licenca.license", DataPath & "\Licenca.license")
                    If File.Exists(DataPath & "\Licenca.license") Then
                        Dim FInfo As New FileInfo(DataPath & "\Licenca.license")
                        FInfo.Attributes = FileAttributes.Normal
                        Dim ac As FileSecurity = FInfo.GetAccessControl()
                        ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                        FInfo.SetAccessControl(ac)
                        FInfo = Nothing
                    End If
                End If
            End If
            ' Uses the same company scan as the UAC branch, but folders and files are looked for
            ' only under the old path.
            For idfirme As Integer = 1 To 10
                If Not Directory.Exists(DataPath & "\" & idfirme.ToString()) Then
                    If Directory.Exists(_StariPutDoBaze & "\" & idfirme.ToString()) Then
                        ' This folder gets no explicit rule either; new files inside it get theirs
                        ' just after copying.
                        Directory.CreateDirectory(DataPath & "\" & idfirme.ToString())
                        If File.Exists(_StariPutDoBaze & "\" & idfirme.ToString() & "\Baza.db") Then
                            File.Copy(_StariPutDoBaze & "\" & idfirme.ToString() & "\Baza.db", DataPath & "\" & idfirme.ToString() & "\Baza.db")
                            If File.Exists(DataPath & "\" & idfirme.ToString() & "\Baza.db") Then
                                Dim FInfo As New FileInfo(DataPath & "\" & idfirme.ToString() & "\Baza.db")
                                FInfo.Attributes = FileAttributes.Normal
                                Dim ac As FileSecurity = FInfo.GetAccessControl()
                                ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                                FInfo.SetAccessControl(ac)
                                FInfo = Nothing
                            End If
                        End If

                        If File.Exists(_StariPutDoBaze & "\" & idfirme.ToString() & "\config.xml") Then
                            File.Copy(_StariPutDoBaze & "\" & idfirme.ToString() & "\config.xml", DataPath & "\" & idfirme.ToString() & "\config.xml")
                            If File.Exists(DataPath & "\" & idfirme.ToString() & "\config.xml") Then
                                Dim FInfo As New FileInfo(DataPath & "\" & idfirme.ToString() & "\config.xml")
                                FInfo.Attributes = FileAttributes.Normal
                                Dim ac As FileSecurity = FInfo.GetAccessControl()
                                ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                                FInfo.SetAccessControl(ac)
                                FInfo = Nothing
                            End If
                        End If
                        If File.Exists(_StariPutDoBaze & "\" & idfirme.ToString() & "\Logo.png") Then
                            File.Copy(_StariPutDoBaze & "\" & idfirme.ToString() & "\Logo.png", DataPath & "\" & idfirme.ToString() & "\Logo.png")
                            If File.Exists(DataPath & "\" & idfirme.ToString() & "\Logo.png") Then
                                Dim FInfo As New FileInfo(DataPath & "\" & idfirme.ToString() & "\Logo.png")
                                FInfo.Attributes = FileAttributes.Normal
                                Dim ac As FileSecurity = FInfo.GetAccessControl()
                                ac.AddAccessRule(New FileSystemAccessRule(BuiltinUsers, FileSystemRights.FullControl, AccessControlType.Allow))
                                FInfo.SetAccessControl(ac)
                                FInfo = Nothing
                            End If
                        End If

                    End If
                End If
            Next

        End If
        ' Runs the setup for id 0 outside any Try, so an exception here reaches Main's handler and
        ' skips the registry step below. Id 0 is also what the default "UPDATE*0" command passes.
        Dim cls As New DataDirectorySetup(0, Nothing)
        cls = Nothing
        Try
            ' A company gets its setup only when its Baza.db exists in DataPath; for example,
            ' folders 1 and 3 with databases lead to calls with 1 and 3. An exception ends the
            ' loop silently, so later ids are skipped.
            For i As Integer = 1 To 10
                If File.Exists(DataPath & "\" & i.ToString() & "\Baza.db") Then
                    cls = New DataDirectorySetup(i, Nothing)
                    cls = Nothing
                End If
            Next
        Catch ex As Exception

        End Try
        ' Sets both Move and UpdateBaze to "1" under the native key when the Move value exists
        ' there, and otherwise under Wow6432Node when it exists there. Registry.SetValue creates
        ' the UpdateBaze key if it is missing. Failures here are ignored silently, unlike in
        ' Main's UPDATE branch.
        Try


            ' A Nothing result, meaning a missing key or value, means the install has no Move flag
            ' at this location.
            Vrednost = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Drabera\Fakturiranje\Move", "Move", Nothing)
            If Vrednost IsNot Nothing Then
                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Drabera\Fakturiranje\Move", "Move", "1")
                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Drabera\Fakturiranje\UpdateBaze", "UpdateBaze", "1")
                Exit Try
            End If

            ' Reached only when the native Move value is absent, so at most one of the two
            ' locations is written.
            Vrednost = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Drabera\Fakturiranje\Move", "Move", Nothing)
            If Vrednost IsNot Nothing Then
                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Drabera\Fakturiranje\Move", "Move", "1")
                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Drabera\Fakturiranje\UpdateBaze", "UpdateBaze", "1")
            End If

        Catch ex As Exception
        Finally

        End Try
        ' The result is 0, and Main ignores it.
        Return Nothing
    End Function


End Module
