''' <summary>
''' Searches nested controls depth-first and returns the first exact name match, or Nothing.
''' </summary>
Module ControlExtensions
    Public Function FindControl(parent As Control, name As String) As Control
        For Each ctl As Control In parent.Controls
            If ctl.Name = name Then Return ctl
            ' Descending before the next sibling lets a nested match beat later siblings.
            Dim found = FindControl(ctl, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function
End Module
