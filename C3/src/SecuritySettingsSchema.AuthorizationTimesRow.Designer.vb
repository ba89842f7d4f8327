Option Strict Off
Option Explicit On

Partial Public Class SecuritySettingsSchema
    Inherits Global.System.Data.DataSet
    
    Partial Public Class AuthorizationTimesRow
        Inherits Global.System.Data.DataRow
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TuesdayFrom3() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.TuesdayFrom3Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TuesdayFrom3' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.TuesdayFrom3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WednesdayFrom1() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.WednesdayFrom1Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'WednesdayFrom1' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.WednesdayFrom1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WednesdayTo1() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.WednesdayTo1Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'WednesdayTo1' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.WednesdayTo1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WednesdayFrom2() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.WednesdayFrom2Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'WednesdayFrom2' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.WednesdayFrom2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WednesdayTo2() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.WednesdayTo2Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'WednesdayTo2' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.WednesdayTo2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WednesdayFrom3() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.WednesdayFrom3Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'WednesdayFrom3' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.WednesdayFrom3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WednesdayTo3() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.WednesdayTo3Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'WednesdayTo3' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.WednesdayTo3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ThursdayFrom1() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.ThursdayFrom1Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ThursdayFrom1' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.ThursdayFrom1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ThursdayTo1() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.ThursdayTo1Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ThursdayTo1' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.ThursdayTo1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ThursdayFrom2() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.ThursdayFrom2Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ThursdayFrom2' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.ThursdayFrom2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ThursdayTo2() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.ThursdayTo2Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ThursdayTo2' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.ThursdayTo2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ThursdayFrom3() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.ThursdayFrom3Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ThursdayFrom3' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.ThursdayFrom3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ThursdayTo3() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.ThursdayTo3Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ThursdayTo3' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.ThursdayTo3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FridayFrom1() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.FridayFrom1Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'FridayFrom1' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.FridayFrom1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FridayTo1() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.FridayTo1Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'FridayTo1' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.FridayTo1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FridayFrom2() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.FridayFrom2Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'FridayFrom2' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.FridayFrom2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FridayTo2() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.FridayTo2Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'FridayTo2' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.FridayTo2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FridayFrom3() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.FridayFrom3Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'FridayFrom3' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.FridayFrom3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FridayTo3() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.FridayTo3Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'FridayTo3' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.FridayTo3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SaturdayFrom1() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.SaturdayFrom1Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SaturdayFrom1' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.SaturdayFrom1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SaturdayTo1() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.SaturdayTo1Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SaturdayTo1' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.SaturdayTo1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SaturdayFrom2() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.SaturdayFrom2Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SaturdayFrom2' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.SaturdayFrom2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SaturdayTo2() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.SaturdayTo2Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SaturdayTo2' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.SaturdayTo2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SaturdayFrom3() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.SaturdayFrom3Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SaturdayFrom3' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.SaturdayFrom3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SaturdayTo3() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.SaturdayTo3Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SaturdayTo3' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.SaturdayTo3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SundayFrom1() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.SundayFrom1Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SundayFrom1' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.SundayFrom1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SundayTo1() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.SundayTo1Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SundayTo1' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.SundayTo1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SundayFrom2() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.SundayFrom2Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SundayFrom2' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.SundayFrom2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SundayTo2() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.SundayTo2Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SundayTo2' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.SundayTo2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SundayFrom3() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.SundayFrom3Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SundayFrom3' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.SundayFrom3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SundayTo3() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.SundayTo3Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SundayTo3' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.SundayTo3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TuesdayTo3() As System.TimeSpan
            Get
                Try 
                    Return CType(Me(Me.tableAuthorizationTimes.TuesdayTo3Column),Global.System.TimeSpan)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TuesdayTo3' in table 'AuthorizationTimes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAuthorizationTimes.TuesdayTo3Column) = value
            End Set
        End Property
        
    End Class
    
End Class
