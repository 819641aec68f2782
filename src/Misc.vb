' Holds shared declarations for other code: the server kinds, a flag-style config location option,
' and delegate signatures for device changes and identification progress.
Imports Neurotec.Devices
Imports Neurotec.IO

Public Enum ServerType
    NServer
    NClusterServer
End Enum

Friend Enum UserConfigLocationOption As UInt32
Product = &H20
Product_VersionMajor = &H21
Product_VersionMinor = &H22
Product_VersionBuild = &H24
Product_VersionRevision = &H28
Company_Product = &H30
''' <summary>
''' Each value adds bits: &amp;H20 for product, &amp;H10 for company and &amp;H1 to &amp;H8 for a
''' version part, so &amp;H31 = &amp;H20 + &amp;H10 + &amp;H1.
''' </summary>
Company_Product_VersionMajor = &H31
Company_Product_VersionMinor = &H32
Company_Product_VersionBuild = &H34
Company_Product_VersionRevision = &H38
Evidence = &H40
Other = &H8000
End Enum

Public Delegate Sub OnDeviceChange(ByVal sender As Object, ByVal e As NDeviceManagerDeviceEventArgs)

Public Delegate Sub IdentificationProgressDelegate(ByVal donePercents As Integer, ByVal templatesFound As Integer)
