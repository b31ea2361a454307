Imports System.Runtime.InteropServices 'GuidAttribute

'=============================================================================
<GuidAttribute("380D72FF-E072-4b43-8480-4ED61278D981")> _
Public Interface CPLPageCommon
    Property Owner() As CPLPageOwner

    ' Population: refresh your screen from the owner's data
    Sub UpdateUI(ByVal forceUpdate As Boolean)

    ''' <summary>
    ''' Both pages shown implement this and UpdateUI as no-ops; their text loads only when Owner is
    ''' assigned.
    ''' </summary>
    Sub CalibrationNotify()
End Interface
