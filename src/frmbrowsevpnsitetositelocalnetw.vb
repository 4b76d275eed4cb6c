''' <summary>
''' No code of its own; the form shows only its designer layout.
''' </summary>
Public Class frmbrowsevpnsitetositelocalnetw

End Class
