Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices

  ''' <summary>
  ''' Classe base configurazione di un dispositivo
  ''' </summary>
<ClassInterface(ClassInterfaceType.AutoDual), ProgId("Obraria.HAL.DeviceConfig"), Description("Classe base configurazione di un dispositivo")> _
Public Class DeviceConfig
  ''' <summary>
  ''' Shared default instance. Since = and &lt;&gt; compare references, callers can test a config
  ''' against Empty by identity.
  ''' </summary>
  Public Shared ReadOnly Empty As New DeviceConfig

  ''' <summary>
  ''' Accesso alle proprietà impostabili
  ''' </summary>
  ''' <value>Nome della proprietà da impostare</value>
  <System.Runtime.CompilerServices.IndexerName("Property")> _
  Default Property Item(ByVal name As String) As Object
    Get
      ' Only public instance properties are found, and the name must match case exactly. An
      ' unknown name returns Nothing, the same as a property that holds Nothing.
      Dim p As PropertyInfo = Me.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.Public)
      If p IsNot Nothing Then
        Return p.GetValue(Me, Nothing)
      Else
        Return Nothing
      End If
    End Get
    Set(ByVal value As Object)
      ' An unknown name is ignored without any error. Use SetProperty to learn whether the value
      ' was actually set.
      Dim p As PropertyInfo = Me.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.Public)
      If p IsNot Nothing Then
        p.SetValue(Me, value, Nothing)
      End If
    End Set
  End Property

  ''' <summary>
  ''' Imposta il valore di una proprietà
  ''' </summary>
  ''' <param name="name">Nome della proprietà</param>
  ''' <param name="value">Nuovo valore della proprietà</param>
  ''' <param name="throwException">Solleva se <em>True</em>, ignora il tentativo se
  ''' <em>False</em> eventuali eccezioni legate all'impostazione della proprietà</param>
  ''' <returns><em>True</em> se la proprietà è stata impostata correttamente
  ''' <em>False</em> in caso contrario.</returns>
  Public Function SetProperty(ByVal name As String, ByVal value As Object, Optional ByVal throwException As Boolean = True) As Boolean
    ' When throwException is False, a missing property and a failing setter both return False.
    ' When it is True, a missing property raises a plain Exception and setter errors propagate.
    Dim p As PropertyInfo = Me.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.Public)
    If p IsNot Nothing Then
      Try
        p.SetValue(Me, value, Nothing)
        Return True
      Catch ex As Exception
        If throwException Then
          ' Rethrows the caught exception and keeps its original stack trace.
          Throw
        Else
          Return False
        End If
      End Try
    Else
      If throwException Then
        Throw New Exception(String.Format("Impossibile impostare il valore della proprietà {0}: proprietà non trovata nell'oggetto configurazione di tipo {1}", name, Me.GetType().Name))
      Else
        Return False
      End If

    End If
  End Function

  ''' <summary>
  ''' Indica se l'oggetto espone la proprietà specificata
  ''' </summary>
  ''' <param name="name">Nome della proprietà</param>
  ''' <returns><em>True</em> se la proprietà esiste, <em>False</em> in caso contrario</returns>
  Public Function HasProperty(ByVal name As String) As Boolean
    ' This uses the default GetProperty lookup, which also matches public Shared properties. The
    ' indexer and SetProperty only look at instance properties.
    Dim p As PropertyInfo = Me.GetType().GetProperty(name)
    If p IsNot Nothing Then
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Operatore di disuguaglianza
  ''' </summary>
  ''' <param name="obj1">Primo oggetto</param>
  ''' <param name="obj2">Secondo oggetto</param>
  ''' <returns>
  ''' <em>True</em> se gli oggetti non sono lo stesso oggetto
  ''' <em>False</em> in caso contrario
  ''' </returns>
  Public Shared Operator <>(ByVal obj1 As DeviceConfig, ByVal obj2 As DeviceConfig) As Boolean
    ' Reference inequality: two distinct configs with identical values are unequal.
    Return Not (obj1 Is obj2)
  End Operator

  ''' <summary>
  ''' Operatore di uguaglianza
  ''' </summary>
  ''' <param name="obj1">Primo oggetto</param>
  ''' <param name="obj2">Secondo oggetto</param>
  ''' <returns>
  ''' <em>True</em> se gli oggetti sono lo stesso oggetto
  ''' <em>False</em> in caso contrario
  ''' </returns>
  Public Shared Operator =(ByVal obj1 As DeviceConfig, ByVal obj2 As DeviceConfig) As Boolean
    ' Reference equality only; property values are never compared.
    Return obj1 Is obj2
  End Operator

End Class

''' <summary>
''' Classe rappresentante un ObjectFactory per i tipi derivati da DeviceConfig
''' </summary>
<ClassInterface(ClassInterfaceType.AutoDual), ProgId("Obraria.HAL.DeviceConfigFactory"), Description("Classe rappresentante un ObjectFactory per i tipi derivati da DeviceConfig")> _
Public Class DeviceConfigFactory
  Inherits ObjectFactory(Of DeviceConfig)

  ''' <summary>
  ''' Costruttore privato: impedisce ad altre classi
  ''' di creare una istanza
  ''' </summary>
  Private Sub New()
  End Sub
End Class
