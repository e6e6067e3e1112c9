' STAND-IN for the Windows file-system ACLs, which Mono implements on Windows only (on Linux
' every call throws PlatformNotSupportedException). The build of src/UpdateBaze.vbproj runs
' this tool on the built UpdateBaze.exe when it is not built on Windows. It replaces each call
' of the six members below: a Get... gives a new, empty DirectorySecurity or FileSecurity, in
' which the rule the program then adds lands; a Set... keeps nothing, since Linux has no
' Windows ACLs. A Windows build is not touched.
Imports Mono.Cecil
Imports Mono.Cecil.Cil

Module Program

    Function Main(args As String()) As Integer
        Dim changed As Integer = 0
        Using asm As AssemblyDefinition = AssemblyDefinition.ReadAssembly(args(0), New ReaderParameters With {.ReadWrite = True})
            For Each t As TypeDefinition In asm.MainModule.GetTypes()
                For Each m As MethodDefinition In t.Methods
                    If m.HasBody Then changed += StandIn(m)
                Next
            Next
            If changed > 0 Then asm.Write()
        End Using
        Console.WriteLine("AccessControl stand-in: " & changed & " calls replaced in " & args(0))
        Return 0
    End Function

    ' Each call becomes a pop of its arguments (and of the instance), then for a Get... a new
    ' security object of the type the call returned. The call instruction itself turns into the
    ' first pop, so jumps to it still land at the start of the replacement.
    Private Function StandIn(m As MethodDefinition) As Integer
        Dim il As ILProcessor = m.Body.GetILProcessor()
        Dim count As Integer = 0
        For Each ins As Instruction In m.Body.Instructions.ToArray()
            Dim called As MethodReference = TryCast(ins.Operand, MethodReference)
            If called Is Nothing OrElse (ins.OpCode <> OpCodes.Call AndAlso ins.OpCode <> OpCodes.Callvirt) Then Continue For
            Dim owner As String = called.DeclaringType.FullName
            If owner <> "System.IO.DirectoryInfo" AndAlso owner <> "System.IO.FileInfo" AndAlso owner <> "System.IO.Directory" Then Continue For
            If called.Name <> "GetAccessControl" AndAlso called.Name <> "SetAccessControl" Then Continue For

            Dim pops As Integer = called.Parameters.Count + If(called.HasThis, 1, 0)
            ins.OpCode = OpCodes.Pop
            ins.Operand = Nothing
            Dim last As Instruction = ins
            For i As Integer = 2 To pops
                Dim pop As Instruction = il.Create(OpCodes.Pop)
                il.InsertAfter(last, pop)
                last = pop
            Next
            If called.Name = "GetAccessControl" Then
                Dim ctor As New MethodReference(".ctor", m.Module.TypeSystem.Void, called.ReturnType) With {.HasThis = True}
                il.InsertAfter(last, il.Create(OpCodes.Newobj, ctor))
            End If
            count += 1
        Next
        Return count
    End Function

End Module
