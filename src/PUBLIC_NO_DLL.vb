' Shared module state: one Short selection value and four System.Drawing.Color fields, all
' default.
Option Strict Off
Option Explicit On 

Imports System

Module PUBLIC_NO_DLL

    Public SelectedOpt As Short

    Public top_c1 As System.Drawing.Color
    Public top_c2 As System.Drawing.Color
    Public back_c1 As System.Drawing.Color
    Public back_c2 As System.Drawing.Color

End Module
