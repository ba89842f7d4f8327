Namespace UI
    ''' <summary>Rappresenta la classe base per la gestione di oggetti TextBox</summary>
    <ToolboxBitmap(GetType(System.Windows.Forms.TextBox))> _
    Public Class TextBoxBase
        Inherits System.Windows.Forms.TextBox

#Region " Proprietà "

        ''' <summary>Esegue la validazione se il testo non viene modificato.</summary>
        <System.ComponentModel.Category("LORVITOR"), _
        System.ComponentModel.DefaultValue(False), _
        System.ComponentModel.Description("Esecuzione validazione in caso di valore non modificato.")> _
        Public Property ValidationUnmodified() As Boolean
            Get
                Return Me.m_ValidationUnmodified
            End Get
            Set(ByVal value As Boolean)
                Me.m_ValidationUnmodified = value
            End Set
        End Property
        Private m_ValidationUnmodified As Boolean = False

#End Region

        ''' <summary>
        ''' Set by any key down and cleared only after a validation that is not cancelled.
        ''' </summary>
        Private m_Modified As Boolean = False
        Private m_PerformValidating As Boolean = False

        ''' <summary>Viene superata la pressione di un tasto tramite TextBoxBase.</summary>
        ''' <param name="e"><see cref="KeyEventArgs"/>.</param>
        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            MyBase.OnKeyDown(e)
            ' Any key counts as an edit, including navigation keys, so the next Validating runs
            ' handlers.
            Me.m_Modified = True
        End Sub

        ''' <summary>Visualizza testo  selezionato su focus.</summary>
        ''' <param name="e">Riferimento a <see cref="EventArgs"/>.</param>
        Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
            MyBase.OnGotFocus(e)
            Me.SelectAll()
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
            ' Handlers run only after a key press, with ValidationUnmodified on, or when forced by
            ' PerformValidating; an already cancelled event skips them.
            If Not (e.Cancel) AndAlso ((Me.m_Modified) OrElse (Me.m_ValidationUnmodified) OrElse (Me.m_PerformValidating)) Then
                MyBase.OnValidating(e)
            End If
            ' On failure the edit flag stays set, so the next focus change validates again.
            If Not e.Cancel Then
                Me.m_Modified = False
            End If
        End Sub

        Public Function PerformValidating() As Boolean
            ' Forces OnValidating to run handlers even without edits; reset once the call returns.
            Me.m_PerformValidating = True
            PerformValidating = Utils.PerformValidating(Me)
            Me.m_PerformValidating = False
        End Function

    End Class

End Namespace
