' Stand-in for the Syncfusion WinForms libraries (not the vendor's code): types and members written from this project's callers.
Namespace Syncfusion.Scripting
    Public Enum ScriptLanguages
        VB
        C_Sharp
    End Enum
    <Serializable>
    Public Class Script
        Public Property Language As ScriptLanguages
    End Class
    Public Class ScriptingManager
        Public Sub New(site As Object, script As Object)
        End Sub
        Public Event CompileError(sender As Object, evtArgs As VsaErrorEventArgs)
        Public ReadOnly Property Script As New Script
        Public ReadOnly Property NeedToCompile As Boolean
        Public ReadOnly Property IsScriptRunning As Boolean
        Public Sub LoadScript(path As String)
        End Sub
        Public Function CompileScript() As Boolean
            Return True
        End Function
        Public Sub RunScript()
        End Sub
        Public Sub ResetScriptEngine()
        End Sub
    End Class
    Public Class VsaErrorEventArgs
        Inherits EventArgs
    End Class
End Namespace
Namespace Syncfusion.Scripting
    ' names used by 003 SymbolForm.8.vb; unresolved in the code base (may be project sample classes)
    Public Class DiagramScriptSite
        Public Sub New(diagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram)
        End Sub
    End Class
    Public Class DiagramScript
    End Class
End Namespace
Namespace Syncfusion.Scripting.Design
    Public Class ScriptEditControl
        Inherits System.Windows.Forms.Control
        Public Property EnableExternalCompile As Boolean
        Public Sub InitializeScriptEditor(mgr As Syncfusion.Scripting.ScriptingManager)
        End Sub
    End Class
    Public Class ScriptEditForm
        Inherits System.Windows.Forms.Form
        Public ReadOnly Property ScriptEditControl As New ScriptEditControl
    End Class
End Namespace
Namespace Syncfusion.Scripting
    ' NOTE: must NOT live in a Syncfusion.Runtime.* namespace (would shadow System.Runtime in DiagramTool-namespace files)
    Public NotInheritable Class AppStateSerializer
        Public Shared ReadOnly Property CustomBinder As System.Runtime.Serialization.SerializationBinder
    End Class
End Namespace
