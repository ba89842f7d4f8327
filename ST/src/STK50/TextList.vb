#Region " Imports "

Imports System
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.ComponentModel

#End Region

Namespace STK50

	''' <devdoc>
	''' Classe lista di testi.
	''' </devdoc>
	<Description("Lista di testi"), ProgId("ST.STK50.TextList"), ClassInterface(ClassInterfaceType.AutoDual)> _
	Public Class TextList
		Inherits List(Of Text)
	End Class

End Namespace
