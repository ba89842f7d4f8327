Imports System.IO
Imports System.Reflection

''' <summary>
''' Classe per la creazione di oggetti del tipo
''' specificato a partire da una lista di tipi pubblicati
''' su file specificato per mezzo della proprietà <see cref="ObjectFactory(Of T).AssemblyPath"/>
''' </summary>
Public Class ObjectFactory(Of T)
  Private Const ASSEMBLY_EXTENSION As String = "*.dll"

  ''' <summary>
  ''' Shared fields exist per closed generic type, so DeviceFactory and DeviceConfigFactory keep
  ''' separate paths and type lists.
  ''' </summary>
  Private Shared _objectTypes As Dictionary(Of String, Type)
  ''' <summary>
  ''' The relative path is resolved against the current working directory.
  ''' </summary>
  Private Shared _assemblyPath As String = "."
  Private Shared _typesTable As DataTable

  ''' <summary>
  ''' Directory dove verranno raccolti i driver che gestiscono
  ''' gli oggetti.
  ''' </summary>
  ''' <value>Path della directory di ricerca dei driver</value>
  Public Shared Property AssemblyPath() As String
    Get
      Return _assemblyPath
    End Get
    Set(ByVal value As String)
      ' Setting the same path does not rescan. The new path is stored before LoadTypes runs, so it
      ' stays set even if LoadTypes throws.
      If Not _assemblyPath = value Then
        _assemblyPath = value
        LoadTypes()
      End If
    End Set
  End Property

  ''' <summary>
  ''' DataTable contenente i tipi disponibili correntemente
  ''' </summary>
  Public Shared ReadOnly Property TypesTable() As DataTable
    Get
      Return _typesTable
    End Get
  End Property

  ''' <summary>
  ''' Array contenente i tipi disponibili correntemente
  ''' </summary>
  Public Shared ReadOnly Property Types() As Type()
    Get
      ' Returns a new array each call, in dictionary order.
      Return (New List(Of Type)(_objectTypes.Values)).ToArray()
    End Get
  End Property

  ''' <summary>
  ''' Ritorna la short description dell'attributo del tipo specificato
  ''' </summary>
  ''' <param name="itemType">Tipo</param>
  ''' <returns>Stringa contenente la ShortDescription</returns>
  Private Shared Function GetShortDescription(ByVal itemType As Type) As String
    ' Inherited attributes are ignored. Without exactly one ShortDescriptionAttribute, the type
    ' name is used.
    Dim att() As Object = itemType.GetCustomAttributes(GetType(ShortDescriptionAttribute), False)
    If att.Length = 1 Then
      Return CType(att(0), ShortDescriptionAttribute).ShortDescription
    End If
    Return itemType.Name
  End Function

  ''' <summary>
  ''' Carica in memoria tutti i tipi delle classi derivate da T
  ''' </summary>
  Private Shared Sub LoadTypes()
    ' Throws before anything is cleared, so the lists from the previous load stay in place.
    If Not IO.Directory.Exists(_assemblyPath) Then
      Throw New Exception(String.Format("La directory {0} non esiste", AssemblyPath))
    End If
    ' Both lists are rebuilt from scratch. Assemblies loaded by earlier scans stay loaded in the
    ' AppDomain.
    _objectTypes = New Dictionary(Of String, Type)

    If Not _typesTable Is Nothing Then
      _typesTable.Dispose()
    End If

    _typesTable = New DataTable()
    _typesTable.Columns.Add("Key")
    _typesTable.Columns.Add("Value")

    ' Only the top directory is searched, not its subfolders.
    Dim assemblyList() As String = Directory.GetFiles(_assemblyPath, ASSEMBLY_EXTENSION)
    For Each asm As String In assemblyList
      Try
        ' LoadFile needs an absolute path. If any file fails to load, or any of its types fails in
        ' GetTypes, the whole file is skipped silently.
        Dim a As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(IO.Path.GetFullPath(asm))
        If a IsNot Nothing Then
          For Each itemType As Type In a.GetTypes
            ' Only concrete subclasses are taken, direct or indirect. T itself is excluded.
            If itemType.IsSubclassOf(GetType(T)) AndAlso Not itemType.IsAbstract Then
              ' When the same full name appears in several DLLs, the first file in GetFiles order
              ' wins.
              If Not _objectTypes.ContainsKey(itemType.FullName) Then
                _objectTypes.Add(itemType.FullName, itemType)
                ' Key holds the display text and Value holds the assembly-qualified name accepted
                ' by Create.
                _typesTable.Rows.Add(GetShortDescription(itemType), itemType.AssemblyQualifiedName)
              End If
            End If
          Next
        End If
      Catch ex As Exception
      End Try
    Next
  End Sub

  Shared Sub New()
    ' Scans "." on first use of this closed type.
    LoadTypes()
  End Sub

  ''' <summary>
  ''' Ritorna <em>True</em> se l'oggetto specificato puà essere creato
  ''' da questo ObjectFactory, <em>False</em> in caso contrario.
  ''' </summary>
  ''' <param name="objType">Tipo specificato</param>
  ''' <returns><em>True</em> se l'oggetto specificato puà essere creato
  ''' da questo ObjectFactory, <em>False</em> in caso contrario.</returns>
  Public Shared Function CanCreate(ByVal objType As Type) As Boolean
    ' Matches by full name or by identity, so a same-named type from another assembly also returns
    ' True. Nothing throws NullReferenceException.
    If _objectTypes.ContainsKey(objType.FullName) Then
      Return True
    Else
      For Each itemType As Type In _objectTypes.Values
        If itemType Is objType Then
          Return True
        End If
      Next
    End If
    Return False
  End Function

  Public Shared Function CanCreate(ByVal fullTypeName As String) As Boolean
    If _objectTypes.ContainsKey(fullTypeName) Then
      Return True
    Else
      ' Type.GetType returns Nothing unless the name resolves, which usually needs an
      ' assembly-qualified name.
      Dim requestedType As Type = System.Type.GetType(fullTypeName)
      If requestedType IsNot Nothing Then
        For Each itemType As Type In _objectTypes.Values
          If itemType Is requestedType Then
            Return True
          End If
        Next
      End If
    End If
    Return False
  End Function

  ''' <summary>
  ''' Crea un oggetto del tipo specificato
  ''' </summary>
  ''' <param name="objType">Tipo specificato</param>
  ''' <returns>Oggetto del tipo specificato</returns>
  Public Shared Function Create(ByVal objType As Type) As T
    ' Matches by identity only, so CanCreate can return True while this returns Nothing. The type
    ' needs a public parameterless constructor.
    For Each itemType As Type In _objectTypes.Values
      If itemType Is objType Then
        Return CType(Activator.CreateInstance(itemType), T)
      End If
    Next
    Return Nothing
  End Function

  Public Shared Function Create(ByVal fullTypeName As String) As T
    ' Accepts a full name or an assembly-qualified name, such as the Value column of TypesTable.
    ' Returns Nothing if neither matches.
    If _objectTypes.ContainsKey(fullTypeName) Then
      Return CType(Activator.CreateInstance(_objectTypes(fullTypeName)), T)
    Else
      For Each itemType As Type In _objectTypes.Values
        If itemType.AssemblyQualifiedName = fullTypeName Then
          Return CType(Activator.CreateInstance(itemType), T)
        End If
      Next
      Return Nothing
    End If
  End Function

End Class
