Imports System.Windows.Forms
Imports IVM_Commn.NS_Videowall.camGrpRecIVM

<Serializable()> _
Public Class ZSequenceIVM

    Private mSequenceName As String
    Private mMonitorID As Integer
    ''' <summary>
    ''' Keyed by view name, so each view appears once and enumeration runs in sorted name order, not
    ''' in the order views were added.
    ''' </summary>
    Private mViewsDwellTimeLookup As SortedList = New SortedList()

    Public Sub New(ByVal sequenceName As String,
              ByVal monitorID As Integer)

        mSequenceName = sequenceName
        mMonitorID = monitorID


    End Sub

    ''' <summary>
    ''' Leaves the name Nothing and the monitor ID 0 until the setters are called.
    ''' </summary>
    Public Sub New()
    End Sub

    'Adding view to a sequence
    Public Sub AddView(ByVal grpRec As camGrpRecIVM,
                       ByVal ipDwellTime As Integer)
        Dim vStruct As ViewsDwellTimesStructIVM
        Dim ViewName As String

        vStruct.grpRec = grpRec
        vStruct.dwellTime = ipDwellTime

        ' grpRec must not be Nothing, or this line throws.
        ViewName = grpRec.mCAMERA_GROUP_NAME

        ' A repeated view name keeps its first dwell time, and the new one is dropped.
        If Not (mViewsDwellTimeLookup.ContainsKey(ViewName)) Then
            mViewsDwellTimeLookup.Add(ViewName, vStruct)
        Else
            MessageBox.Show("View " & ViewName & " already added to sequence")
        End If

    End Sub

    'Removing view from sequence
    Public Sub RemoveView(ByVal grpName As String)

        'Control Group present in the dictonary, then remove its entry from the dictonary

        If (mViewsDwellTimeLookup.ContainsKey(grpName)) Then
            mViewsDwellTimeLookup.Remove(grpName)
        Else
            MessageBox.Show("View " & grpName & " not found in sequence",
                            Application.ProductName,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
        End If

    End Sub

    'Setting Monitor id of a sequence
    Public Sub setMonitorID(ByVal monitorID As Integer)

        mMonitorID = monitorID

    End Sub

    'Setting sequence name
    Public Sub setSequenceName(ByVal seqName As String)

        mSequenceName = seqName

    End Sub

    'Get nummber of views in a Sequence
    Public Function getNumViews() As Integer

        Return mViewsDwellTimeLookup.Count

    End Function

    'Gets the structure included views and corresponding dwell times
    Public Function getViewsDwellTimesLookup() As SortedList

        ' Returns the live list, not a copy. Entries hold the structure by value, so changing a
        ' retrieved ViewsDwellTimesStructIVM does not update the list.
        Return mViewsDwellTimeLookup

    End Function

    'Gets sequence name
    Public Function getSequenceName() As String

        Return mSequenceName

    End Function

    'Gets Monitor ID
    Public Function getMonitorID() As Integer

        Return mMonitorID

    End Function


End Class

' views with the corresponding dwell time
<Serializable()> _
Public Structure ViewsDwellTimesStructIVM

    Dim grpRec As camGrpRecIVM
    Dim dwellTime As Integer

End Structure
