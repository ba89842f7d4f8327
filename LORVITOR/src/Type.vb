Imports System.Reflection

''' <summary>
''' Provides a number of helper methods for type values and
''' expressions.
''' </summary>
Public Class Type

	''' <summary>
	''' Holds only shared members and cannot be instantiated.
	''' </summary>
	Private Sub New()
	End Sub

	''' <param name="typeName">Name of type to resolve</param>
	Public Shared Function [GetType](ByVal typeName As String) As System.Type

		' Defaults are no throwing and case-insensitive matching.
		Return [GetType](typeName, False, True)

	End Function

	''' <param name="typeName">Name of type to resolve</param>
	''' <param name="throwOnError">Result if type name cannot be resolved</param>
	Public Shared Function [GetType](ByVal typeName As String, ByVal throwOnError As Boolean) As System.Type

		Return [GetType](typeName, throwOnError, True)

	End Function

	''' <param name="typeName">Name of type to resolve</param>
	''' <param name="throwOnError">Result if type name cannot be resolved</param>
	''' <param name="ignoreCase">Whether the case of the type name is ignored</param>
	Public Shared Function [GetType](ByVal typeName As String, ByVal throwOnError As Boolean, ByVal ignoreCase As Boolean) As System.Type

		' Misses do not throw here, so the other assemblies are still searched.
		Dim result As System.Type = System.Type.GetType(typeName, False, ignoreCase)

		If result IsNot Nothing Then
			Return result
		End If

		' search in entry assembly
		If Assembly.GetEntryAssembly() IsNot Nothing Then result = Assembly.GetEntryAssembly().GetType(typeName, False, ignoreCase)

		If result IsNot Nothing Then
			Return result
		End If

		' search in exectuting assembly
		result = Assembly.GetExecutingAssembly().GetType(typeName, False, ignoreCase)

		If result IsNot Nothing Then
			Return result
		End If

		' search in all current domain assemblies
		For Each asm As Assembly In AppDomain.CurrentDomain.GetAssemblies()
			' The first assembly in the domain's load order that has a matching name wins.
			result = asm.GetType(typeName, False, ignoreCase)
			If result IsNot Nothing Then
				Return result
			End If
		Next asm

		' This is reached only when no assembly knows the name.
		If throwOnError Then
			Return System.Type.GetType(typeName, True, ignoreCase)
		End If
		Return Nothing

	End Function

End Class
