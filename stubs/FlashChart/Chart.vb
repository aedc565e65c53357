Imports System.Xml

'Stand-in for the outside FlashChart control, a Flash chart renderer that can't be had here.
'It draws no chart: it shows the caption and, for each dataset of DataXML, its series name and values as text.
Public Class Chart
    Inherits Control

    Public Enum Charts
        MSLine
    End Enum

    Private _DataXML As String = ""

    Public Property Chart() As Charts
    Public Property DataFilePath() As String

    Public Property DataXML() As String
        Get
            Return _DataXML
        End Get
        Set(ByVal value As String)
            _DataXML = value
            Dim sText As String = ""
            Try
                Dim oDocument As New XmlDocument
                oDocument.LoadXml(value)
                sText = oDocument.DocumentElement.GetAttribute("caption") + vbCrLf
                For Each oDataset As XmlElement In oDocument.DocumentElement.SelectNodes("dataset")
                    sText += vbCrLf + oDataset.GetAttribute("seriesName") + ":"
                    For Each oSet As XmlElement In oDataset.SelectNodes("set")
                        sText += " " + oSet.GetAttribute("value")
                    Next
                Next
            Catch ex As Exception
            End Try
            Text = sText
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.DrawString(Text, Font, Brushes.Black, 4, 4)
    End Sub
End Class
