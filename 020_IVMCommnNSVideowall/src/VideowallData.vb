'Camera Group Record
<Serializable()> _
Public Class camGrpRecIVM
    Public mCAMERA_GROUP_NAME As String
    ''' <summary>
    ''' Kept by the add and remove methods rather than read from the table; getNumSlotsFilled
    ''' returns the table's own count.
    ''' </summary>
    Public mNUM_CAMERAS As Short
    Public mCAMERA_LAYOUT As String
    Public mTOTAL_SLOTS As String
    Public mDESCRIPTION As String

    'Hashtable
    Public mALL_CAMERA_DETAILS As Hashtable

    ''' <summary>
    ''' Returns the number of cameras in the group by returning the hastable's count
    ''' </summary>
    ''' <returns>Number of cameras in the group</returns>
    ''' <remarks></remarks>
    Public Function getNumSlotsFilled() As Short
        Return mALL_CAMERA_DETAILS.Count
    End Function

    ''' <summary>
    ''' Returns a "camRecIVM" type record based on the slot number specified
    ''' </summary>
    ''' <param name="slotNum">The slot number for the camera</param>
    ''' <returns>A single camera record, if any <see cref="camRecIVM" /></returns>
    ''' <remarks></remarks>
    Public Function getCameraDetailsBySlotNumAsPosition(ByVal slotNum As Short) As camRecIVM
        Try
            ' addCameraToGroup keys the table by the slot number as a String; a missing key
            ' returns Nothing without throwing.
            Return CType(mALL_CAMERA_DETAILS.Item(CStr(slotNum)), camRecIVM)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Error#: " & Err.Number & "Desc.:" & Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Returns a "camRecIVM" type record based on the slot number specified
    ''' </summary>
    ''' <param name="slotNum">The slot number for the camera</param>
    ''' <returns>A single camera record, if any <see cref="camRecIVM" /></returns>
    ''' <remarks></remarks>
    Public Function getCameraDetailsBySlotNumAsString(ByVal slotNum As String) As camRecIVM
        Try
            Return CType(mALL_CAMERA_DETAILS.Item(slotNum), camRecIVM)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Err.Number, Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Constructs a group's information record
    ''' </summary>
    ''' <returns>String containing group's information</returns>
    ''' <remarks>The name, number of cameras, total slots, layout, description and the camera details are comma delimited</remarks>
    Public Function constructCameraGroupLine() As String
        Dim vDataLine As String
        Dim vCurrCamRec As camRecIVM
        Dim displayRows As String

        Try
            vDataLine = "~"
            For i As Integer = 0 To mNUM_CAMERAS - 1
                ' Reads slots "0" to mNUM_CAMERAS - 1, keyed as addCameraToGroup stores them; a
                ' missing slot gives Nothing and the next line throws.
                vCurrCamRec = mALL_CAMERA_DETAILS.Item(CStr(i))
                ' User name, password and codec are not written to the line.
                displayRows = vCurrCamRec.mSLOT_NUM & "|" & _
                    vCurrCamRec.mVZ_NAME & "|" & _
                    vCurrCamRec.mVZ_IPADDR & "|" & _
                    vCurrCamRec.mCAMERA_NAME & "|" & _
                    vCurrCamRec.mCAMERA_INDEX & "|" & _
                    vCurrCamRec.mCAMERA_COMPANY & "|" & _
                    vCurrCamRec.mCAMERA_MODEL & "|" & _
                    vCurrCamRec.mCAMERA_PTZ_STATUS & "|" & _
                    vCurrCamRec.mCAMERA_MD_STATUS & "|" & _
                    vCurrCamRec.mCAMERA_MAC_ADDRESS & "|" & _
                    vCurrCamRec.mCAMERA_USER_ACCESS_LEVEL & "|" & _
                    vCurrCamRec.mVZ_MAC_ADDRESS & "|"

                vDataLine = vDataLine & displayRows
            Next

            ' Example: name Lobby, 1 camera, 4 slots, layout 2x2 and an empty description give
            ' "Lobby,1,4,2x2,,~" followed by twelve '|'-ended camera fields. Values are not
            ' escaped, so a ',' or '|' inside one reads as a separator.
            constructCameraGroupLine = mCAMERA_GROUP_NAME & "," & _
                mNUM_CAMERAS & "," & _
                mTOTAL_SLOTS & "," & _
                mCAMERA_LAYOUT & "," & _
                mDESCRIPTION & "," & _
                vDataLine
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Err.Number, Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Adds a camera to the group
    ''' </summary>
    ''' <param name="cameraRecord">The record containing the camera information</param>
    ''' <param name="slotNum">The slot number for the camera to be added</param>
    ''' <remarks><see cref="camRecIVM" /></remarks>
    Public Function addCameraToGroup(ByRef cameraRecord As camRecIVM,
                                     ByRef slotNum As String)
        Try
            ' Add throws if this slot key is already present or is Nothing, and the error goes to
            ' a message box; the camera is then not counted.
            mALL_CAMERA_DETAILS.Add(slotNum, cameraRecord)
            mNUM_CAMERAS = mNUM_CAMERAS + 1
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Err.Number, Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Removes a camera from the group
    ''' </summary>
    ''' <param name="slotNum">The slot number for the camera to be removed</param>
    ''' <remarks></remarks>
    Public Function removeCameraFromGroup(ByRef slotNum As String)
        Dim dictEnum As IDictionaryEnumerator
        Dim vRemCamRec As camRecIVM
        Dim keyPosition As Short

        Try
            keyPosition = 0
            dictEnum = mALL_CAMERA_DETAILS.GetEnumerator

            While dictEnum.MoveNext
                vRemCamRec = CType(dictEnum.Value, camRecIVM)

                ' Matches on the record's own mSLOT_NUM, not the table key; only the first match
                ' is removed, and no match leaves the group unchanged.
                If vRemCamRec.mSLOT_NUM = slotNum Then
                    ' Exit While must follow the Remove at once, because a Hashtable enumerator
                    ' throws on MoveNext after the table has changed.
                    mALL_CAMERA_DETAILS.Remove(dictEnum.Key)
                    mNUM_CAMERAS = mNUM_CAMERAS - 1
                    Exit While
                End If
                keyPosition = keyPosition + 1
            End While
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Err.Number, Err.Description)
        End Try
    End Function

    Private Sub Class_Initialize_Renamed()
        ' Created here so that Count, Add and enumeration do not meet a table that is Nothing.
        mALL_CAMERA_DETAILS = New Hashtable
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


End Class

<Serializable()> _
Public Class camRecIVM
    'Slot number information
    Public mSLOT_NUM As String
    Public mVZ_NAME As String
    Public mVZ_IPADDR As String
    Public mVZ_MAC_ADDRESS As String

    'Camera information
    Public mCAMERA_NAME As String
    Public mCAMERA_INDEX As String
    Public mCAMERA_COMPANY As String
    Public mCAMERA_MODEL As String
    Public mCAMERA_PTZ_STATUS As String
    Public mCAMERA_MD_STATUS As String
    Public mCAMERA_MAC_ADDRESS As String
    Public mCAMERA_USER_ACCESS_LEVEL As String

    'Adding these for the RTSP monitor streaming support
    Public mVZ_USER_NAME As String
    Public mVZ_USER_PASSWD As String
    Public mCAMERA_CODEC As Integer

End Class
