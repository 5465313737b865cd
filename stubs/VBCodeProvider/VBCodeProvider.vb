' Stand-in for the VB compiler behind the framework's VBCodeProvider (vbc, or vbnc under Mono, which Debian doesn't ship):
' a CodeDomProvider of the same name, linked into RalbeFen's source, over the served Roslyn VB compiler.
Imports System.CodeDom.Compiler
Imports System.IO
Imports System.Reflection
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic

Namespace Global.Microsoft.VisualBasic
    ''' <summary>
    ''' Stands in for the framework's VBCodeProvider, whose compiler (vbc, or vbnc under Mono) is not
    ''' on this system: map-math scripts are compiled in-process by the Roslyn VB compiler. Being in
    ''' the project's own source, this type wins over the framework's where the map-math forms write
    ''' New Microsoft.VisualBasic.VBCodeProvider. Referenced assemblies given by file name alone are
    ''' taken from the runtime's folder.
    ''' </summary>
    Public Class VBCodeProvider
        Inherits CodeDomProvider

        Public Overrides ReadOnly Property FileExtension As String
            Get
                Return "vb"
            End Get
        End Property

        <Obsolete>
        Public Overrides Function CreateCompiler() As ICodeCompiler
            Return Nothing
        End Function

        <Obsolete>
        Public Overrides Function CreateGenerator() As ICodeGenerator
            Return Nothing
        End Function

        ''' <summary>
        ''' Compiles the sources into a library (an exe when GenerateExecutable). Errors, and
        ''' warnings when WarningLevel is above 0, come back in Errors; on success CompiledAssembly
        ''' is loaded from memory (GenerateInMemory) or from the written file.
        ''' </summary>
        Public Overrides Function CompileAssemblyFromSource(ByVal options As CompilerParameters, ByVal ParamArray sources() As String) As CompilerResults
            Dim results As New CompilerResults(options.TempFiles)
            Dim runtimeDir As String = Path.GetDirectoryName(GetType(Object).Assembly.Location)
            Dim refs As New List(Of MetadataReference) From {MetadataReference.CreateFromFile(GetType(Object).Assembly.Location)}
            For Each r As String In options.ReferencedAssemblies
                refs.Add(MetadataReference.CreateFromFile(If(File.Exists(r), r, Path.Combine(runtimeDir, r))))
            Next
            Dim trees As New List(Of SyntaxTree)
            For Each s As String In sources
                trees.Add(VisualBasicSyntaxTree.ParseText(s))
            Next
            Dim outputPath As String = options.OutputAssembly
            If String.IsNullOrEmpty(outputPath) Then outputPath = options.TempFiles.AddExtension(If(options.GenerateExecutable, "exe", "dll"), Not options.GenerateInMemory)
            Dim compOptions As New VisualBasicCompilationOptions(If(options.GenerateExecutable, OutputKind.ConsoleApplication, OutputKind.DynamicallyLinkedLibrary))
            If options.GenerateExecutable AndAlso Not String.IsNullOrEmpty(options.MainClass) Then compOptions = compOptions.WithMainTypeName(options.MainClass)
            Dim compilation As VisualBasicCompilation = VisualBasicCompilation.Create(Path.GetFileNameWithoutExtension(outputPath), trees, refs, compOptions)

            Dim image As New MemoryStream
            Dim emitted As Emit.EmitResult = compilation.Emit(image)
            For Each d As Diagnostic In emitted.Diagnostics
                Dim isWarning As Boolean = (d.Severity = DiagnosticSeverity.Warning)
                If d.Severity <> DiagnosticSeverity.Error AndAlso Not (isWarning AndAlso options.WarningLevel > 0) Then Continue For
                Dim span As FileLinePositionSpan = d.Location.GetLineSpan()
                results.Errors.Add(New CompilerError(span.Path, span.StartLinePosition.Line + 1, span.StartLinePosition.Character + 1, d.Id, d.GetMessage()) With {.IsWarning = isWarning})
            Next
            results.NativeCompilerReturnValue = If(emitted.Success, 0, 1)
            If emitted.Success Then
                If options.GenerateInMemory Then
                    results.CompiledAssembly = Assembly.Load(image.ToArray())
                Else
                    File.WriteAllBytes(outputPath, image.ToArray())
                    results.PathToAssembly = outputPath
                    results.CompiledAssembly = Assembly.LoadFrom(outputPath)
                End If
            End If
            Return results
        End Function
    End Class
End Namespace
