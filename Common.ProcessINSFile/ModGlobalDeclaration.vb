' Holds two project-wide integer counters, both starting at zero.
Option Strict On
Option Explicit On

Public Module ModGlobalDeclaration
   Public Property LineCounter() As Integer = 0
   Public Property PlaneCounter() As Integer = 0
End Module
