Partial Class MapShapeMan
    Inherits System.Windows.Forms.Form

End Class
