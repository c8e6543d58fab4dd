' Mutable per-fitting row of public fields with no behaviour, so all of its values come from
' callers.
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports GeneralCommand = WeltaVex.GeneralCommand

Public Class FittingTable
    Public prepipeid As Int32
    Public kfactor As Double
    Public family As Int32
    Public id As String
    Public number As Int32
    ''' <summary>
    ''' Defaults: reqdiameter is an empty string, partnerelbow is 0, narrower is 2,
    ''' pcdirectionconnection is -1 and v_flow is 0.
    ''' </summary>
    Public reqdiameter As String = ""
    Public partnerelbow As Int32 = 0
    Public psr As PipeSystemReplacer
    Public narrower As Int32 = 2
    Public kfactorcurve As Double
    Public pcdirectionconnection As Int32 = -1
    Public v_flow As Double = 0
    ''' <summary>
    ''' This field is not created here, so it stays Nothing until a caller assigns a Dictionary.
    ''' </summary>
    Public v_flow_onbranches As Dictionary(Of Int32, Double)
End Class
