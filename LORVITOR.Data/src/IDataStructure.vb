''' <summary>
''' Reads column metadata by table and column name, one attribute per call. Length, precision,
''' scale and position are returned as Int64. Data type name, default and comment are returned
''' as String.
''' </summary>
Public Interface IDataStructure
    ''' <summary>
    ''' Restituisce un valore booleano che specifica se NULL è un valore ammesso dalla colonna della tabella specificata.
    ''' </summary>
    Function GetColumnAllowNull(ByVal tableName As String, ByVal columnName As String) As Boolean

    ''' <summary>
    ''' Restituisce la lunghezza in caratteri per la colonna specificata.
    ''' </summary>
    Function GetColumnMaxLength(ByVal tableName As String, ByVal columnName As String) As Int64

    ''' <summary>
    ''' Restituisce la precisione della parte numerica per la colonna specificata.
    ''' </summary>
    Function GetColumnNumericPrecision(ByVal tableName As String, ByVal columnName As String) As Int64

    ''' <summary>
    ''' Restituisce la scala della parte numerica per la colonna specificata.
    ''' </summary>
    Function GetColumnNumericScale(ByVal tableName As String, ByVal columnName As String) As Int64

    ''' <summary>
    ''' Restituiscela posizione ordinale di una colonna della tabella.
    ''' </summary>
    Function GetColumnOrdinalPosition(ByVal tableName As String, ByVal columnName As String) As Int64

    ''' <summary>
    ''' Restituisce il nome del tipo di dati per una colonna della tabella.
    ''' </summary>
    Function GetColumnDataTypeName(ByVal tableName As String, ByVal columnName As String) As String

    ''' <summary>
    ''' Restituisce il valore predefinito per una colonna della tabella.
    ''' </summary>
    Function GetColumnDefaultValue(ByVal tableName As String, ByVal columnName As String) As String

    ''' <summary>
    ''' Restituisce il commento associato ad una colonna della tabella.
    ''' </summary>
    Function GetColumnComment(ByVal tableName As String, ByVal columnName As String) As String

    Function GetDataDriver() As String

End Interface
