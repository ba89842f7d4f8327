Partial Public Class ExampleForm
    Inherits System.Windows.Forms.Form

End Class
