Namespace SOLVIREX
''' <summary>
''' Defaults shared by the suite's helpers.
''' </summary>
Public Class Global_Tools_and_Defaults
    ''' <summary>
    ''' The date that a cell which cannot be read as a date sorts as, in a form Convert.ToDateTime
    ''' reads; it lies before any real date.
    ''' </summary>
    Public Const default_date As String = "1-1-1000 0:00:00.0000"
End Class
End Namespace
