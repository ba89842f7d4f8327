Partial Public Class SecuritySettingsSchema
    Inherits Global.System.Data.DataSet
    
    Partial Public Class AuthorizationTimesDataTable
        Inherits Global.System.Data.DataTable
        Implements Global.System.Collections.IEnumerable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddAuthorizationTimesRow(ByVal ID As Integer, ByVal MondayFrom1 As System.TimeSpan, ByVal MondayTo1 As System.TimeSpan, ByVal MondayFrom2 As System.TimeSpan, ByVal MondayTo2 As System.TimeSpan, ByVal MondayFrom3 As System.TimeSpan, ByVal MondayTo3 As System.TimeSpan, ByVal TuesdayFrom1 As System.TimeSpan, ByVal TuesdayTo1 As System.TimeSpan, ByVal TuesdayFrom2 As System.TimeSpan, ByVal TuesdayTo2 As System.TimeSpan, ByVal TuesdayFrom3 As System.TimeSpan, ByVal WednesdayFrom1 As System.TimeSpan, ByVal WednesdayTo1 As System.TimeSpan, ByVal WednesdayFrom2 As System.TimeSpan, ByVal WednesdayTo2 As System.TimeSpan, ByVal WednesdayFrom3 As System.TimeSpan, ByVal WednesdayTo3 As System.TimeSpan, ByVal ThursdayFrom1 As System.TimeSpan, ByVal ThursdayTo1 As System.TimeSpan, ByVal ThursdayFrom2 As System.TimeSpan, ByVal ThursdayTo2 As System.TimeSpan, ByVal ThursdayFrom3 As System.TimeSpan, ByVal ThursdayTo3 As System.TimeSpan, ByVal FridayFrom1 As System.TimeSpan, ByVal FridayTo1 As System.TimeSpan, ByVal FridayFrom2 As System.TimeSpan, ByVal FridayTo2 As System.TimeSpan, ByVal FridayFrom3 As System.TimeSpan, ByVal FridayTo3 As System.TimeSpan, ByVal SaturdayFrom1 As System.TimeSpan, ByVal SaturdayTo1 As System.TimeSpan, ByVal SaturdayFrom2 As System.TimeSpan, ByVal SaturdayTo2 As System.TimeSpan, ByVal SaturdayFrom3 As System.TimeSpan, ByVal SaturdayTo3 As System.TimeSpan, ByVal SundayFrom1 As System.TimeSpan, ByVal SundayTo1 As System.TimeSpan, ByVal SundayFrom2 As System.TimeSpan, ByVal SundayTo2 As System.TimeSpan, ByVal SundayFrom3 As System.TimeSpan, ByVal SundayTo3 As System.TimeSpan, ByVal TuesdayTo3 As System.TimeSpan) As AuthorizationTimesRow
            Dim rowAuthorizationTimesRow As AuthorizationTimesRow = CType(Me.NewRow,AuthorizationTimesRow)
            Dim columnValuesArray() As Object = New Object() {ID, MondayFrom1, MondayTo1, MondayFrom2, MondayTo2, MondayFrom3, MondayTo3, TuesdayFrom1, TuesdayTo1, TuesdayFrom2, TuesdayTo2, TuesdayFrom3, WednesdayFrom1, WednesdayTo1, WednesdayFrom2, WednesdayTo2, WednesdayFrom3, WednesdayTo3, ThursdayFrom1, ThursdayTo1, ThursdayFrom2, ThursdayTo2, ThursdayFrom3, ThursdayTo3, FridayFrom1, FridayTo1, FridayFrom2, FridayTo2, FridayFrom3, FridayTo3, SaturdayFrom1, SaturdayTo1, SaturdayFrom2, SaturdayTo2, SaturdayFrom3, SaturdayTo3, SundayFrom1, SundayTo1, SundayFrom2, SundayTo2, SundayFrom3, SundayTo3, TuesdayTo3}
            rowAuthorizationTimesRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowAuthorizationTimesRow)
            Return rowAuthorizationTimesRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function FindByID(ByVal ID As Integer) As AuthorizationTimesRow
            Return CType(Me.Rows.Find(New Object() {ID}),AuthorizationTimesRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overridable Function GetEnumerator() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As AuthorizationTimesDataTable = CType(MyBase.Clone,AuthorizationTimesDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New AuthorizationTimesDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnID = MyBase.Columns("ID")
            Me.columnMondayFrom1 = MyBase.Columns("MondayFrom1")
            Me.columnMondayTo1 = MyBase.Columns("MondayTo1")
            Me.columnMondayFrom2 = MyBase.Columns("MondayFrom2")
            Me.columnMondayTo2 = MyBase.Columns("MondayTo2")
            Me.columnMondayFrom3 = MyBase.Columns("MondayFrom3")
            Me.columnMondayTo3 = MyBase.Columns("MondayTo3")
            Me.columnTuesdayFrom1 = MyBase.Columns("TuesdayFrom1")
            Me.columnTuesdayTo1 = MyBase.Columns("TuesdayTo1")
            Me.columnTuesdayFrom2 = MyBase.Columns("TuesdayFrom2")
            Me.columnTuesdayTo2 = MyBase.Columns("TuesdayTo2")
            Me.columnTuesdayFrom3 = MyBase.Columns("TuesdayFrom3")
            Me.columnWednesdayFrom1 = MyBase.Columns("WednesdayFrom1")
            Me.columnWednesdayTo1 = MyBase.Columns("WednesdayTo1")
            Me.columnWednesdayFrom2 = MyBase.Columns("WednesdayFrom2")
            Me.columnWednesdayTo2 = MyBase.Columns("WednesdayTo2")
            Me.columnWednesdayFrom3 = MyBase.Columns("WednesdayFrom3")
            Me.columnWednesdayTo3 = MyBase.Columns("WednesdayTo3")
            Me.columnThursdayFrom1 = MyBase.Columns("ThursdayFrom1")
            Me.columnThursdayTo1 = MyBase.Columns("ThursdayTo1")
            Me.columnThursdayFrom2 = MyBase.Columns("ThursdayFrom2")
            Me.columnThursdayTo2 = MyBase.Columns("ThursdayTo2")
            Me.columnThursdayFrom3 = MyBase.Columns("ThursdayFrom3")
            Me.columnThursdayTo3 = MyBase.Columns("ThursdayTo3")
            Me.columnFridayFrom1 = MyBase.Columns("FridayFrom1")
            Me.columnFridayTo1 = MyBase.Columns("FridayTo1")
            Me.columnFridayFrom2 = MyBase.Columns("FridayFrom2")
            Me.columnFridayTo2 = MyBase.Columns("FridayTo2")
            Me.columnFridayFrom3 = MyBase.Columns("FridayFrom3")
            Me.columnFridayTo3 = MyBase.Columns("FridayTo3")
            Me.columnSaturdayFrom1 = MyBase.Columns("SaturdayFrom1")
            Me.columnSaturdayTo1 = MyBase.Columns("SaturdayTo1")
            Me.columnSaturdayFrom2 = MyBase.Columns("SaturdayFrom2")
            Me.columnSaturdayTo2 = MyBase.Columns("SaturdayTo2")
            Me.columnSaturdayFrom3 = MyBase.Columns("SaturdayFrom3")
            Me.columnSaturdayTo3 = MyBase.Columns("SaturdayTo3")
            Me.columnSundayFrom1 = MyBase.Columns("SundayFrom1")
            Me.columnSundayTo1 = MyBase.Columns("SundayTo1")
            Me.columnSundayFrom2 = MyBase.Columns("SundayFrom2")
            Me.columnSundayTo2 = MyBase.Columns("SundayTo2")
            Me.columnSundayFrom3 = MyBase.Columns("SundayFrom3")
            Me.columnSundayTo3 = MyBase.Columns("SundayTo3")
            Me.columnTuesdayTo3 = MyBase.Columns("TuesdayTo3")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnID = New Global.System.Data.DataColumn("ID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnID)
            Me.columnMondayFrom1 = New Global.System.Data.DataColumn("MondayFrom1", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMondayFrom1)
            Me.columnMondayTo1 = New Global.System.Data.DataColumn("MondayTo1", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMondayTo1)
            Me.columnMondayFrom2 = New Global.System.Data.DataColumn("MondayFrom2", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMondayFrom2)
            Me.columnMondayTo2 = New Global.System.Data.DataColumn("MondayTo2", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMondayTo2)
            Me.columnMondayFrom3 = New Global.System.Data.DataColumn("MondayFrom3", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMondayFrom3)
            Me.columnMondayTo3 = New Global.System.Data.DataColumn("MondayTo3", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMondayTo3)
            Me.columnTuesdayFrom1 = New Global.System.Data.DataColumn("TuesdayFrom1", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTuesdayFrom1)
            Me.columnTuesdayTo1 = New Global.System.Data.DataColumn("TuesdayTo1", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTuesdayTo1)
            Me.columnTuesdayFrom2 = New Global.System.Data.DataColumn("TuesdayFrom2", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTuesdayFrom2)
            Me.columnTuesdayTo2 = New Global.System.Data.DataColumn("TuesdayTo2", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTuesdayTo2)
            Me.columnTuesdayFrom3 = New Global.System.Data.DataColumn("TuesdayFrom3", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTuesdayFrom3)
            Me.columnWednesdayFrom1 = New Global.System.Data.DataColumn("WednesdayFrom1", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWednesdayFrom1)
            Me.columnWednesdayTo1 = New Global.System.Data.DataColumn("WednesdayTo1", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWednesdayTo1)
            Me.columnWednesdayFrom2 = New Global.System.Data.DataColumn("WednesdayFrom2", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWednesdayFrom2)
            Me.columnWednesdayTo2 = New Global.System.Data.DataColumn("WednesdayTo2", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWednesdayTo2)
            Me.columnWednesdayFrom3 = New Global.System.Data.DataColumn("WednesdayFrom3", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWednesdayFrom3)
            Me.columnWednesdayTo3 = New Global.System.Data.DataColumn("WednesdayTo3", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWednesdayTo3)
            Me.columnThursdayFrom1 = New Global.System.Data.DataColumn("ThursdayFrom1", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnThursdayFrom1)
            Me.columnThursdayTo1 = New Global.System.Data.DataColumn("ThursdayTo1", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnThursdayTo1)
            Me.columnThursdayFrom2 = New Global.System.Data.DataColumn("ThursdayFrom2", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnThursdayFrom2)
            Me.columnThursdayTo2 = New Global.System.Data.DataColumn("ThursdayTo2", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnThursdayTo2)
            Me.columnThursdayFrom3 = New Global.System.Data.DataColumn("ThursdayFrom3", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnThursdayFrom3)
            Me.columnThursdayTo3 = New Global.System.Data.DataColumn("ThursdayTo3", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnThursdayTo3)
            Me.columnFridayFrom1 = New Global.System.Data.DataColumn("FridayFrom1", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFridayFrom1)
            Me.columnFridayTo1 = New Global.System.Data.DataColumn("FridayTo1", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFridayTo1)
            Me.columnFridayFrom2 = New Global.System.Data.DataColumn("FridayFrom2", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFridayFrom2)
            Me.columnFridayTo2 = New Global.System.Data.DataColumn("FridayTo2", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFridayTo2)
            Me.columnFridayFrom3 = New Global.System.Data.DataColumn("FridayFrom3", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFridayFrom3)
            Me.columnFridayTo3 = New Global.System.Data.DataColumn("FridayTo3", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFridayTo3)
            Me.columnSaturdayFrom1 = New Global.System.Data.DataColumn("SaturdayFrom1", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSaturdayFrom1)
            Me.columnSaturdayTo1 = New Global.System.Data.DataColumn("SaturdayTo1", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSaturdayTo1)
            Me.columnSaturdayFrom2 = New Global.System.Data.DataColumn("SaturdayFrom2", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSaturdayFrom2)
            Me.columnSaturdayTo2 = New Global.System.Data.DataColumn("SaturdayTo2", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSaturdayTo2)
            Me.columnSaturdayFrom3 = New Global.System.Data.DataColumn("SaturdayFrom3", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSaturdayFrom3)
            Me.columnSaturdayTo3 = New Global.System.Data.DataColumn("SaturdayTo3", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSaturdayTo3)
            Me.columnSundayFrom1 = New Global.System.Data.DataColumn("SundayFrom1", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSundayFrom1)
            Me.columnSundayTo1 = New Global.System.Data.DataColumn("SundayTo1", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSundayTo1)
            Me.columnSundayFrom2 = New Global.System.Data.DataColumn("SundayFrom2", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSundayFrom2)
            Me.columnSundayTo2 = New Global.System.Data.DataColumn("SundayTo2", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSundayTo2)
            Me.columnSundayFrom3 = New Global.System.Data.DataColumn("SundayFrom3", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSundayFrom3)
            Me.columnSundayTo3 = New Global.System.Data.DataColumn("SundayTo3", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSundayTo3)
            Me.columnTuesdayTo3 = New Global.System.Data.DataColumn("TuesdayTo3", GetType(System.TimeSpan), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTuesdayTo3)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnID}, true))
            Me.columnID.AllowDBNull = false
            Me.columnID.Unique = true
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewAuthorizationTimesRow() As AuthorizationTimesRow
            Return CType(Me.NewRow,AuthorizationTimesRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New AuthorizationTimesRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(AuthorizationTimesRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent AuthorizationTimesRowChanged(Me, New AuthorizationTimesRowChangeEvent(CType(e.Row,AuthorizationTimesRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent AuthorizationTimesRowChanging(Me, New AuthorizationTimesRowChangeEvent(CType(e.Row,AuthorizationTimesRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent AuthorizationTimesRowDeleted(Me, New AuthorizationTimesRowChangeEvent(CType(e.Row,AuthorizationTimesRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent AuthorizationTimesRowDeleting(Me, New AuthorizationTimesRowChangeEvent(CType(e.Row,AuthorizationTimesRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveAuthorizationTimesRow(ByVal row As AuthorizationTimesRow)
            Me.Rows.Remove(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            Dim ds As SecuritySettingsSchema = New SecuritySettingsSchema()
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "AuthorizationTimesDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        s2.SetLength(0)
                        schema.Write(s2)
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class Key_AuthorizationsDataTable
        Inherits Global.System.Data.DataTable
        Implements Global.System.Collections.IEnumerable
        
        Private columnKeyID As Global.System.Data.DataColumn
        
        Private columnTimeZoneID As Global.System.Data.DataColumn
        
        Private columnDoorID As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "Key_Authorizations"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property KeyIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnKeyID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TimeZoneIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTimeZoneID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DoorIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDoorID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event Key_AuthorizationsRowChanging As Key_AuthorizationsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event Key_AuthorizationsRowChanged As Key_AuthorizationsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event Key_AuthorizationsRowDeleting As Key_AuthorizationsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event Key_AuthorizationsRowDeleted As Key_AuthorizationsRowChangeEventHandler
        
    End Class
    
End Class
