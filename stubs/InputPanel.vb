' Stand-in for the PDA's soft keyboard (Microsoft.WindowsCE.Forms.InputPanel): there is no
' soft keyboard here, so it is never shown and takes no room.
Namespace Global.Microsoft.WindowsCE.Forms

    Public Class InputPanel
        Inherits System.ComponentModel.Component

        Public Property Enabled As Boolean = False

        Public ReadOnly Property Bounds As System.Drawing.Rectangle
            Get
                Return System.Drawing.Rectangle.Empty
            End Get
        End Property
    End Class

End Namespace
