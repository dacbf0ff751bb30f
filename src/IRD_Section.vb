' Declares section members: row patterns, rules and a string type.
Imports Microsoft.VisualBasic
Imports System

Interface IRD_Section

    Property RowPatterns() As RDRowpatterns

    Property Rules() As RDRules

    Property Type() As String

End Interface
