' Declares combinable drop-line position flags relative to a node, and a parameterless update
' callback delegate.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices

#Region " Enumerations "
<Flags()> _
Public Enum DropLinePositionEnum
	None = &H0
	OnNode = &H1
	AboveNode = &H2
	BelowNode = &H4
	All = OnNode Or AboveNode Or BelowNode
End Enum
#End Region ' Enumerations

Friend Delegate Sub networkUpdate()
