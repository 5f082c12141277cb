' Stand-in for the Syncfusion WinForms libraries (not the vendor's code): types and members written from this project's callers.
' Scripting: a script's source is loaded from a file, compiled with CodeDom and its static Main/Run method called with the site.
Imports System.CodeDom.Compiler

Namespace Syncfusion.Scripting
    Public Enum ScriptLanguages
        VB
        C_Sharp
    End Enum
    ''' <summary>A script: its language and source text (saved after the diagram).</summary>
    <Serializable>
    Public Class Script
        Public Property Language As ScriptLanguages
        Public Property Code As String = ""
    End Class
    Public Class ScriptingManager
        Private ReadOnly _site As Object
        Private ReadOnly _script As New Script
        Private _compiled As Reflection.Assembly
        Private _compiledCode As String
        Private _running As Boolean
        Public Sub New(site As Object, script As Object)
            _site = site
        End Sub
        Public Event CompileError(sender As Object, evtArgs As VsaErrorEventArgs)
        Public ReadOnly Property Script As Script
            Get
                Return _script
            End Get
        End Property
        Public ReadOnly Property Site As Object
            Get
                Return _site
            End Get
        End Property
        ''' <summary>True when the source changed since the last successful compile.</summary>
        Public ReadOnly Property NeedToCompile As Boolean
            Get
                Return _compiled Is Nothing OrElse _compiledCode <> _script.Code
            End Get
        End Property
        Public ReadOnly Property IsScriptRunning As Boolean
            Get
                Return _running
            End Get
        End Property
        ''' <summary>Reads the script source from a file (a missing file leaves the script empty).</summary>
        Public Sub LoadScript(path As String)
            _script.Code = If(Not String.IsNullOrEmpty(path) AndAlso IO.File.Exists(path), IO.File.ReadAllText(path), "")
            _compiled = Nothing
        End Sub
        ''' <summary>Compiles the source; each error raises CompileError. Returns True on success.</summary>
        Public Function CompileScript() As Boolean
            _compiled = Nothing
            If String.IsNullOrWhiteSpace(_script.Code) Then Return False
            Try
                Using provider = CodeDomProvider.CreateProvider(If(_script.Language = ScriptLanguages.VB, "VisualBasic", "CSharp"))
                    Dim p As New CompilerParameters With {.GenerateInMemory = True}
                    p.ReferencedAssemblies.AddRange({"System.dll", "System.Drawing.dll", "System.Windows.Forms.dll", GetType(ScriptingManager).Assembly.Location})
                    Dim r = provider.CompileAssemblyFromSource(p, _script.Code)
                    If r.Errors.HasErrors Then
                        For Each e As CompilerError In r.Errors
                            If Not e.IsWarning Then RaiseEvent CompileError(Me, New VsaErrorEventArgs(e.ErrorText, e.Line))
                        Next
                        Return False
                    End If
                    _compiled = r.CompiledAssembly
                    _compiledCode = _script.Code
                    Return True
                End Using
            Catch ex As Exception
                RaiseEvent CompileError(Me, New VsaErrorEventArgs(ex.Message, 0))
                Return False
            End Try
        End Function
        ''' <summary>Calls the first public static Main or Run method, giving it the site when it takes one argument.</summary>
        Public Sub RunScript()
            If _compiled Is Nothing Then Return
            For Each t In _compiled.GetTypes()
                For Each m In t.GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
                    If (m.Name = "Main" OrElse m.Name = "Run") AndAlso m.GetParameters().Length <= 1 Then
                        _running = True
                        Try
                            m.Invoke(Nothing, If(m.GetParameters().Length = 1, New Object() {_site}, New Object() {}))
                        Finally
                            _running = False
                        End Try
                        Return
                    End If
                Next
            Next
        End Sub
        Public Sub ResetScriptEngine()
            _compiled = Nothing
            _running = False
        End Sub
    End Class
    Public Class VsaErrorEventArgs
        Inherits EventArgs
        Public Sub New()
        End Sub
        Public Sub New(description As String, line As Integer)
            Me.Description = description : Me.Line = line
        End Sub
        Public ReadOnly Property Description As String
        Public ReadOnly Property Line As Integer
    End Class
    ''' <summary>What a script is given: the diagram it works on.</summary>
    Public Class DiagramScriptSite
        Public Sub New(diagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram)
            Me.Diagram = diagram
        End Sub
        Public ReadOnly Property Diagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram
    End Class
    Public Class DiagramScript
    End Class
End Namespace
Namespace Syncfusion.Scripting.Design
    ''' <summary>Edits the script source of a scripting manager.</summary>
    Public Class ScriptEditControl
        Inherits System.Windows.Forms.Control
        Private ReadOnly _text As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .WordWrap = False, .AcceptsTab = True, .Font = New Font(FontFamily.GenericMonospace, 9)}
        Private _manager As Syncfusion.Scripting.ScriptingManager
        Public Sub New()
            Controls.Add(_text)
            AddHandler _text.TextChanged, Sub(s, e)
                                              If _manager IsNot Nothing Then _manager.Script.Code = _text.Text
                                          End Sub
        End Sub
        Public Property EnableExternalCompile As Boolean
        Public Sub InitializeScriptEditor(mgr As Syncfusion.Scripting.ScriptingManager)
            _manager = mgr
            _text.Text = If(mgr Is Nothing, "", mgr.Script.Code)
        End Sub
    End Class
    Public Class ScriptEditForm
        Inherits System.Windows.Forms.Form
        Private ReadOnly _editor As New ScriptEditControl With {.Dock = DockStyle.Fill}
        Public Sub New()
            Text = "Script"
            ClientSize = New Size(640, 480)
            Controls.Add(_editor)
        End Sub
        Public ReadOnly Property ScriptEditControl As ScriptEditControl
            Get
                Return _editor
            End Get
        End Property
    End Class
End Namespace
Namespace Syncfusion.Scripting
    ' NOTE: must NOT live in a Syncfusion.Runtime.* namespace (would shadow System.Runtime in DiagramTool-namespace files)
    Public NotInheritable Class AppStateSerializer
        ''' <summary>No special binding: types are looked up as written.</summary>
        Public Shared ReadOnly Property CustomBinder As System.Runtime.Serialization.SerializationBinder
    End Class
End Namespace
