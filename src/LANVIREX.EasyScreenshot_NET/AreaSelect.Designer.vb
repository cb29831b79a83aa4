Partial Class AreaSelect
    Inherits LANVIREX.Drawing.ScreenAreaSelector
End Class
