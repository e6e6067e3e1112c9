Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.IO

Partial Public Class DataDirectorySetup

    Private putdodir As String

    Private imaDodatak As Boolean
    Private strDodatak As String

    ''' <summary>
    ''' Prepares the program's data folders under the machine-wide CommonApplicationData folder, so
    ''' every local user can read and write them. An id of 0, which is also the default, selects the
    ''' shared TEMP, Slike and Backup folders. Any other value, negative ones included, selects
    ''' Slike and Backup inside a subfolder named after that number.
    ''' </summary>
    Private Function NapraviDirektorije(Optional ByVal id_firme As Integer = 0) As Byte

        ' Only exactly 0 takes the shared branch. For example, 5 leads to
        ' ...\DrabeRauriranje\5\Slike, and -1 leads to ...\DrabeRauriranje\-1\Slike.
        If id_firme = 0 Then

            ' TEMP and Slike get their attributes and permissions set whether or not they already
            ' exist. A folder created earlier without these rights is therefore brought into line
            ' on each call.
            If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Drabera d.o.o.\DrabeRauriranje\TEMP") Then

                ' CreateDirectory also creates any missing parent folders along the path. One call
                ' is enough even on a machine where the program's folder does not exist yet.
                Dim d As System.IO.DirectoryInfo = IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Drabera d.o.o.\DrabeRauriranje\TEMP")

                ' Setting Normal clears flags such as ReadOnly or Hidden, so the folder is plain
                ' before its permissions are changed.
                d.Attributes = FileAttributes.Normal

                Dim sec As DirectorySecurity = d.GetAccessControl()
                ' Grants the built-in Users group full control. ContainerInherit and ObjectInherit
                ' make the rule apply to every subfolder and file created inside it later. Without
                ' this, ordinary users could not write to a folder created by an administrator.
                sec.AddAccessRule(New FileSystemAccessRule(New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing), FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))

                ' The rule is only held in memory until it is written back here. Writing it
                ' requires permission to change the folder's access list, and the call throws if
                ' that permission is missing.
                d.SetAccessControl(sec)

                d = Nothing

            Else


                ' This is the existing-folder path. It uses a DirectoryInfo on the known path
                ' instead of creating the folder, then applies the same attribute and permission
                ' steps as the creating branch.
                Dim d As New System.IO.DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Drabera d.o.o.\DrabeRauriranje\TEMP")

                d.Attributes = FileAttributes.Normal

                Dim sec As DirectorySecurity = d.GetAccessControl()
                sec.AddAccessRule(New FileSystemAccessRule(New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing), FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))

                d.SetAccessControl(sec)

                d = Nothing

            End If

            ' Slike follows the same pattern as TEMP, with its permissions applied in both the
            ' create and the existing case.
            If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Drabera d.o.o.\DrabeRauriranje\Slike") Then

                Dim d As System.IO.DirectoryInfo = IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Drabera d.o.o.\DrabeRauriranje\Slike")

                d.Attributes = FileAttributes.Normal

                Dim sec As DirectorySecurity = d.GetAccessControl()
                sec.AddAccessRule(New FileSystemAccessRule(New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing), FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))

                d.SetAccessControl(sec)

                d = Nothing

            Else

                Dim d As New System.IO.DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Drabera d.o.o.\DrabeRauriranje\Slike")

                d.Attributes = FileAttributes.Normal

                Dim sec As DirectorySecurity = d.GetAccessControl()
                sec.AddAccessRule(New FileSystemAccessRule(New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing), FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))

                d.SetAccessControl(sec)

                d = Nothing

            End If

            ' Backup has no Else branch, so an existing Backup folder keeps whatever permissions
            ' it already has. Only a newly created one receives the Users rule.
            If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Drabera d.o.o.\DrabeRauriranje\Backup") Then

                Dim d As System.IO.DirectoryInfo = IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Drabera d.o.o.\DrabeRauriranje\Backup")

                d.Attributes = FileAttributes.Normal

                Dim sec As DirectorySecurity = d.GetAccessControl()
                sec.AddAccessRule(New FileSystemAccessRule(New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing), FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))

                d.SetAccessControl(sec)

                d = Nothing

            End If

        Else

            ' The number is inserted with ToString between the base folder and the subfolder name,
            ' which gives each value its own separate Slike and Backup folders.
            If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Drabera d.o.o.\DrabeRauriranje\" + id_firme.ToString + "\Slike") Then

                ' Creating Slike here also creates the numbered parent folder when it is missing.
                ' Only Slike itself gets the explicit rule, not that parent.
                Dim d As System.IO.DirectoryInfo = IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Drabera d.o.o.\DrabeRauriranje\" + id_firme.ToString + "\Slike")

                d.Attributes = FileAttributes.Normal

                Dim sec As DirectorySecurity = d.GetAccessControl()
                sec.AddAccessRule(New FileSystemAccessRule(New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing), FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))

                d.SetAccessControl(sec)

                d = Nothing

            End If

            ' As with the shared Backup folder, permissions are set only when this folder is first
            ' created.
            If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Drabera d.o.o.\DrabeRauriranje\" + id_firme.ToString + "\Backup") Then

                Dim d As System.IO.DirectoryInfo = IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Drabera d.o.o.\DrabeRauriranje\" + id_firme.ToString + "\Backup")

                ' These steps match the other folders: clear the attributes, add the inheritable
                ' rule for Users, then write the access list back.
                d.Attributes = FileAttributes.Normal
                Dim sec As DirectorySecurity = d.GetAccessControl()
                sec.AddAccessRule(New FileSystemAccessRule(New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing), FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                d.SetAccessControl(sec)
                d = Nothing
            End If

        End If

    End Function

End Class
