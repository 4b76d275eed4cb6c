''' <summary>
''' Display only: the grid is read-only and users cannot add or delete rows.
''' </summary>
Public Class frmsitetisiteconnectionprofile

End Class
