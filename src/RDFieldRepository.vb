' Declares a public class that has no members, fields or behavior.
Option Strict On

Imports com.sap.bi.et.common

Public Class RDFieldRepository
End Class
