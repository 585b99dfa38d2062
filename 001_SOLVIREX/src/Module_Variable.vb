' Declares one project-wide Boolean flag, pwdPass, which starts as False.
Namespace SOLVIREX
Module Module_Variable
    Public pwdPass As Boolean
End Module
End Namespace
