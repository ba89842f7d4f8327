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

		' When throwOnError is True, a miss here throws before the other assemblies are
		' searched.
		Dim result As System.Type = System.Type.GetType(typeName, throwOnError, ignoreCase)

		If result IsNot Nothing Then
			Return result
		End If

		' search in entry assembly
		result = Assembly.GetEntryAssembly().GetType(typeName, throwOnError, ignoreCase)

		If result IsNot Nothing Then
			Return result
		End If

		' search in exectuting assembly
		result = Assembly.GetExecutingAssembly().GetType(typeName, throwOnError, ignoreCase)

		If result IsNot Nothing Then
			Return result
		End If

		' search in all current domain assemblies
		For Each asm As Assembly In AppDomain.CurrentDomain.GetAssemblies()
			' The first assembly in the domain's load order that has a matching name wins.
			result = asm.GetType(typeName, throwOnError, ignoreCase)
			If result IsNot Nothing Then
				Return result
			End If
		Next asm

		' This is reached only when throwOnError is False and no assembly knows the name.
		Return Nothing

	End Function

End Class
