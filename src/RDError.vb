' Declares a public class that has no members, fields or behavior.
Option Strict On


Public Class RDError

   End Class
