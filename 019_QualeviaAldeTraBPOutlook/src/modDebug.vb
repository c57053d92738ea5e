' Reports whether a debugger is attached to the running process.
Imports System.Diagnostics
Imports System.Windows.Forms
Imports Qualevia.Allgemein


Public Module modDebug


	Public Function IsDesignNET() As Boolean

		Return Debugger.IsAttached

	End Function


End Module
