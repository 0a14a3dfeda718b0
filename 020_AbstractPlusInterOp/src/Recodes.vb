' Derives SEER site recodes for a tumor by passing a primary site and ICD-O-2 and ICD-O-3
' histology codes to a native library function. Callers set the three write-only inputs, call
' Compute, and then read the recode, aggregate and sub-aggregate results. The native call writes
' those results straight into the output string buffers. Failures are logged and rethrown.
Imports System.Runtime.InteropServices

Public Class Recodes
    Private strHistologyICDO3 As String
    Private strHistologyICDO2 As String
    Private strPSite As String
    ''' <summary>
    ''' These output fields stay Nothing until Compute runs, and each Compute call overwrites them.
    ''' </summary>
    Private strRecode As String
    Private strAggRecode As String
    Private strSubAggRecode As String
    Public WriteOnly Property HistologyICDO2 As String
        Set(value As String)
            strHistologyICDO2 = value
        End Set
    End Property
    Public WriteOnly Property HistologyICDO3 As String
        Set(value As String)
            strHistologyICDO3 = value
        End Set
    End Property
    Public WriteOnly Property Site As String
        Set(value As String)
            strPSite = value
        End Set
    End Property

    Public ReadOnly Property Recode As String
        Get
            Return strRecode
        End Get
    End Property

    Public ReadOnly Property AggregateRecode As String
        Get
            Return strAggRecode
        End Get
    End Property
    Public ReadOnly Property SubAggregateRecode As String
        Get
            Return strSubAggRecode
        End Get
    End Property
    Public Sub Compute()

        Try


            Logger.Log.Write("Computing SEER Site Code", True, False)


            ' Each output starts as a five-character buffer so the native function has
            ' fixed-length storage to write into.
            strRecode = "     "
            strAggRecode = "     "
            strSubAggRecode = "     "






            ' The outputs come first in the argument list and the inputs last, and this order must
            ' match the native signature.
            SEERSiteRecode(strRecode, strSubAggRecode, strAggRecode, strPSite, strHistologyICDO2, strHistologyICDO3)

        Catch ex As Exception
            Logger.Log.Write("Problem found in CStage.Compute " + vbCrLf + ex.Message, True, False)
            Throw ex
        End Try
    End Sub

End Class
Module recodesapi
    ''' <summary>
    ''' Declare marshals these strings as ANSI, and ByVal (VB's in-place string buffer) lets the library write back into them.
    ''' </summary>
    Declare Function SEERSiteRecode Lib "SEERSiteRecode.dll" (ByVal Recode As String, ByVal Sub_Aggregate_Recode As String, ByVal Aggregate_Recode As String, ByVal site As String, ByVal histICDO2 As String, ByVal histICDO3 As String) As Long
End Module
