' NnsTextBox: TextBox の拡張。MT0887 が使うのは TextBox としての機能だけ。
Namespace NnsTextBox
    Public Class NnsTextBox
        Inherits TextBox
    End Class
End Namespace
