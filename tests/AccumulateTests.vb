Imports CA3TV2

''' <summary>
''' Accumulate: frmAccumulate with CA3TNAAT.clsCA3TNAAT, on a network where flowline 2 splits into
''' 3 (major path) and 4 (minor path, Divergence 2), which meet again at 5: 1 -> 2 -> 3|4 -> 5.
''' </summary>
Public Class AccumulateTests

    ''' <summary>
    ''' The two header lines of every allocation and accumulation file in these tests; each expected
    ''' output begins with them unchanged.
    ''' </summary>
    Private Shared ReadOnly strHeader() As String = {"FEATUREID,AREASQKM,ELEV_V,ELEV_X,ELEV_N,ELEV_S", "ID,A,V,X,N,S"}

    ''' <summary>
    ''' Builds a main form for the five-flowline network. Hydroseq falls downstream from 5 to 1.
    ''' PlusFlow links 2 to both 3 and 4, and zero marks the open ends. Passing False leaves the
    ''' divergence output blank, so only the total file is asked for.
    ''' </summary>
    Private Shared Function Accumulate(ByVal ws As Workspace, ByVal blnDivergence As Boolean) As frmMain
        Dim frmStarted As frmMain = NewMain(ws.strFolder)
        ws.WriteDbf("attr/PlusFlowlineVAA.dbf", {"ComID", "Hydroseq", "Divergence"}, {1, 5, 0}, {2, 4, 0}, {3, 3, 1}, {4, 2, 2}, {5, 1, 0})
        ws.WriteDbf("attr/PlusFlow.dbf", {"FROMCOMID", "TOCOMID"}, {0, 1}, {1, 2}, {2, 3}, {2, 4}, {3, 5}, {4, 5}, {5, 0})
        frmStarted.AllocationFile = ws.Write("alloc.txt", strHeader.Concat({"1,1,10,12,8,100", "2,2,20,25,15,200", "3,1,30,33,28,300", "4,1,40,45,35,400", "5,3,50,55,45,500"}).ToArray)
        frmStarted.NHDPlusAttributePath = ws.Combine("attr")
        frmStarted.AccumulationFileTotal = ws.Combine("total.txt")
        frmStarted.AccumulationFileDivergence = If(blnDivergence, ws.Combine("divergence.txt"), "")
        Return frmStarted
    End Function

    ''' <summary>
    ''' Shown, clicked and closed in one go, so the output files are complete before the test reads
    ''' them.
    ''' </summary>
    Private Shared Sub Run(ByVal frmStarted As frmMain)
        Using frmWindow As New frmAccumulate(frmStarted)
            frmWindow.Show()
            frmWindow.btnAccumulate.PerformClick()
            frmWindow.Close()
        End Using
    End Sub

    <Fact>
    Public Sub TotalCountsEachUpstreamCatchmentOnceAndDivergenceStopsTheMinorPath()
        Using ws As New Workspace, boxes As New Boxes
            Run(Accumulate(ws, True))
            ' Flowline 3 totals catchments 1, 2 and 3. Its area is 1+2+1 = 4. V is area-weighted:
            ' (10·1 + 20·2 + 30·1)/4 = 20. X takes the largest (33), N the smallest (8) and S the
            ' sum (600). At 5 each of the five catchments counts once: area 8, V 270/8 = 33.75.
            Assert.Equal(strHeader.Concat({"1,1,10,12,8,100", "2,3,16.6666666666667,25,8,300", "3,4,20,33,8,600", "4,4,22.5,45,8,700", "5,8,33.75,55,8,1500"}), File.ReadAllLines(ws.Combine("total.txt")))
            ' In the divergence file, minor-path flowline 4 holds only its own catchment (area 1,
            ' V 40). Flowline 5 still sums all eight units of area.
            Assert.Equal(strHeader.Concat({"1,1,10,12,8,100", "2,3,16.6666666666667,25,8,300", "3,4,20,33,8,600", "4,1,40,45,35,400", "5,8,33.75,55,8,1500"}), File.ReadAllLines(ws.Combine("divergence.txt")))
            Assert.True(boxes.Showed("CA3T Accumulation has completed successfully!"))
            Assert.Contains("CA3T Accumulation has completed successfully!", Workspace.ActiveLog)
        End Using
    End Sub

    <Fact>
    Public Sub ASingleNamedOutputWritesOnlyThatFile()
        Using ws As New Workspace, boxes As New Boxes
            Run(Accumulate(ws, False))
            Assert.True(File.Exists(ws.Combine("total.txt")))
            Assert.False(File.Exists(ws.Combine("divergence.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub AnOutputThatCannotBeWrittenIsReportedAndLogged()
        Using ws As New Workspace, boxes As New Boxes
            Dim frmStarted As frmMain = Accumulate(ws, False)
            ' A folder sitting at the total file's path makes writing that file fail.
            Directory.CreateDirectory(frmStarted.AccumulationFileTotal)
            Run(frmStarted)
            Assert.True(boxes.Showed("FRMAC052"))
            Assert.Contains("FRMAC052", Workspace.ActiveLog)
        End Using
    End Sub

    <Fact>
    Public Sub AMissingPlusFlowTableGivesCode1()
        Using ws As New Workspace, boxes As New Boxes
            Dim frmStarted As frmMain = Accumulate(ws, True)
            File.Delete(ws.Combine("attr", "PlusFlow.dbf"))
            Run(frmStarted)
            Assert.True(boxes.Showed("CA3T Accumulation failed with a return code of 1"))
            Assert.Contains("PlusFlow.dbf", Workspace.ActiveLog)
            Assert.False(File.Exists(ws.Combine("total.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub AMalformedAllocationLineGivesCode3WithItsNumber()
        Using ws As New Workspace, boxes As New Boxes
            Dim frmStarted As frmMain = Accumulate(ws, True)
            ws.Write("alloc.txt", strHeader.Concat({"1,1,10,12,8,100", "2,2,x,25,15,200"}).ToArray)
            Run(frmStarted)
            Assert.True(boxes.Showed("CA3TNAAT006:  Line 4 "))
            Assert.False(File.Exists(ws.Combine("total.txt")))
        End Using
    End Sub

End Class
