' Declares two value records: a Double with three Short fields, and colored text.
Option Strict Off
Option Explicit On 

Public Structure NUMtype
	Dim pri As Short
	Dim val As Double
	Dim owned As Short
	Dim x As Short
End Structure
   Public Structure FMLAtype
       Dim Text As String
       Dim color As System.Drawing.Color
   End Structure
