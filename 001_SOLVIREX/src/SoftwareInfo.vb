Namespace SOLVIREX
''' <summary>
''' Where the suite's programs keep their settings.
''' </summary>
Public Class SoftwareInfo
    ''' <summary>
    ''' The HKCU subkey of the running program, under the suite's own key, e.g.
    ''' Software\SOLVIREX\URL Manager.
    ''' </summary>
    Public Shared ReadOnly SubProgramRegistryConfigKey As String = $"Software\SOLVIREX\{Application.ProductName}"
End Class
End Namespace
