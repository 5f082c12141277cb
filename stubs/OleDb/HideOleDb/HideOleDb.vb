' Build tool (not a stand-in): HideOleDb <System.Data.dll> <copy>
' Writes a copy of the given System.Data.dll with every type of namespace System.Data.OleDb made
' non-public. Compiling against the copy leaves System.Data.OleDb to the stand-in OleDb.Stub.
Imports Mono.Cecil

Module HideOleDb
    Function Main(args As String()) As Integer
        Dim resolver As New DefaultAssemblyResolver()
        resolver.AddSearchDirectory(Path.GetDirectoryName(Path.GetFullPath(args(0))))
        Using assembly As AssemblyDefinition = AssemblyDefinition.ReadAssembly(args(0), New ReaderParameters With {.AssemblyResolver = resolver})
            Dim hidden As Integer = 0
            For Each type As TypeDefinition In assembly.MainModule.Types
                If type.Namespace = "System.Data.OleDb" AndAlso type.IsPublic Then
                    type.IsPublic = False
                    hidden += 1
                End If
            Next
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(args(1))))
            assembly.Write(args(1))
            Console.WriteLine("HideOleDb: " & hidden & " System.Data.OleDb types hidden in " & args(1))
        End Using
        Return 0
    End Function
End Module
