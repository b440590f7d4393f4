Option Strict Off
Option Explicit On

Module ItteModosi
    '元に戻す（いって戻し）

    Public Structure tblItte
        Public ItteNo As Integer
        Public Index As Integer
        Public Data As Object
        Public Sub Initialize()
        End Sub
    End Structure

    Public gintItteFLG As Integer
    Public gintItteView As Integer
    Public ItteCount As Integer
    Public ItteK(), ItteO(), ItteC(), ItteC1(), ItteR(), ItteR1(), ItteL(), ItteL1(), ItteT(), ItteT1(), ItteJ(), ItteS() As tblItte
    Public ItteKMAX, ItteOMAX, ItteCMAX, ItteRMAX, ItteLMAX, ItteTMAX, ItteSMAX, ItteJMAX As Integer

    Public Sub sItteC(ByVal n As Integer)
        Throw New NotImplementedException
    End Sub
    Public Sub sItteR(ByVal n As Integer)
        Throw New NotImplementedException
    End Sub
    Public Sub sItteL(ByVal n As Integer)
        Throw New NotImplementedException
    End Sub
    Public Sub sItteT(ByVal n As Integer)
        Throw New NotImplementedException
    End Sub
    Public Sub sItteJ(ByVal n As Integer)
        Throw New NotImplementedException
    End Sub
    Public Sub sItteS(ByVal n As Integer)
        Throw New NotImplementedException
    End Sub
    Public Sub sItteO()
        Throw New NotImplementedException
    End Sub
End Module
