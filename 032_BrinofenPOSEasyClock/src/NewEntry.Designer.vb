Partial Class NewEntry
    Inherits System.Windows.Forms.Form

    Friend WithEvents ButtonFullStop As System.Windows.Forms.Button
    Friend WithEvents ButtonHyphen As System.Windows.Forms.Button
    Friend WithEvents ButtonUnderScore As System.Windows.Forms.Button
    Friend WithEvents ButtonSpace As System.Windows.Forms.Button
    Friend WithEvents ButtonBackSpace As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button0 As System.Windows.Forms.Button
    Friend WithEvents LabelFirstName As System.Windows.Forms.Label
    Friend WithEvents TextBoxFirstName As System.Windows.Forms.TextBox
    Friend WithEvents LabelIDCode As System.Windows.Forms.Label
    Friend WithEvents TextBoxIDCode As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSurname As System.Windows.Forms.TextBox
    Friend WithEvents ButtonKeyboardToggle As System.Windows.Forms.Button
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents LabelCopyright As System.Windows.Forms.Label
    Friend WithEvents ButtonAdd As System.Windows.Forms.Button
    Friend WithEvents LabelObleTia As System.Windows.Forms.Label
End Class
