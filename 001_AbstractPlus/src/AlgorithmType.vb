''' <summary>
''' There is no member with value 0, so an unassigned AlgorithmType matches neither TNM nor EOD.
''' </summary>
Public Enum AlgorithmType As Integer
    TNM = 1
    EOD = 2
End Enum
