' The object managers of the entry screens: each names its record table and key fields, its other tables and its grids.

Namespace WELNONO.SAM.OM

    Public Class OM_BusinessOperationsMaster
        Inherits clsOMBase
        Public Sub New()
            ' The DETAIL element and the database table share one name and are keyed by OprtnId
            ' alone. Both grids keep their fields on the TBLCONTROL element, and their rows are
            ' stored under that same OprtnId.
            ProcSetRecord("SAM_tBusnsOprtnMst", "SAM_tBusnsOprtnMst", "OprtnId")
            ProcAddGrid("OperationDetails", "TBLCONTROL", "SAM_tBusnsOprtnDetls")
            ProcAddGrid("SettlementDetails", "TBLCONTROL", "SAM_tBusnsSetlmntOptns")
        End Sub
    End Class

    Public Class OM_FRWBusnsRuleLink_aspx
        Inherits clsOMBase
        Public Sub New()
            ' With two key fields, a row picked in the G/U list carries an ID like "X|Y", which is
            ' split back onto CallerType and CallerTypeId in that order.
            ProcSetRecord("FRW_tBRuleLnk", "FRW_tBRuleLnk", "CallerType", "CallerTypeId")
            ProcAddGrid("GRDBRDetails", "TBLCONTROL", "FRW_tBRuleLnkDetl")
        End Sub
    End Class

    Public Class OM_FRWBusnsRulesEnt
        Inherits clsOMBase
        Public Sub New()
            ProcSetRecord("FRW_tBusnsRulesEnt", "FRW_tBusnsRulesEnt", "BRuleId")
            ProcAddGrid("GRDSubRules", "TBLCONTROL", "FRW_tBusnsSubRules")
        End Sub
    End Class

    Public Class OM_SAMSequenceCreator
        Inherits clsOMBase
        Public Sub New()
            ProcSetRecord("SAM_tSeqInitial", "SAM_tSeqInitial", "Purpose")
            ProcAddGrid("GRDItems", "TBLCONTROL", "SAM_tSeqInitialItems")
        End Sub
    End Class

    Public Class OM_UIMapping
        Inherits clsOMBase
        Public Sub New()
            ProcSetRecord("SAM_tBusnsOprtnUIMapng", "SAM_tBusnsOprtnUIMapng", "ScrId")
            ProcAddGrid("Details", "TBLCONTROL", "SAM_tUIMapping")
        End Sub
    End Class

    Public Class OM_UserLeaveBlock
        Inherits clsOMBase
        Public Sub New()
            ' The record's DETAIL element is named "Table" while its rows go to
            ' SAM_tUsrLeaveBlock, keyed by UsrID only.
            ProcSetRecord("Table", "SAM_tUsrLeaveBlock", "UsrID")
        End Sub
    End Class

    Public Class OM_UserLeaveUnBlock
        Inherits clsOMBase
        Public Sub New()
            ' Configured exactly as OM_UserLeaveBlock, so both screens read and write the same
            ' SAM_tUsrLeaveBlock records.
            ProcSetRecord("Table", "SAM_tUsrLeaveBlock", "UsrID")
        End Sub
    End Class

    Public Class OM_STRestriction
        Inherits clsOMBase
        Public Sub New()
            ProcSetRecord("SAM_tScrTimeRstrctHdr", "SAM_tScrTimeRstrctHdr", "Menu_Id")
            ProcAddTable("SAM_tScrTimeRstrctDetl", "SAM_tScrTimeRstrctDays")
            ' The grid's fields sit on the SAM_tAddDetl element. Its rows go to
            ' SAM_tScrTimeRstrctDetl, the same name the single-row table above uses as its DETAIL
            ' element.
            ProcAddGrid("Address", "SAM_tAddDetl", "SAM_tScrTimeRstrctDetl")
        End Sub
    End Class

    Public Class OMUTRestriction
        Inherits clsOMBase
        Public Sub New()
            ProcSetRecord("SAM_tUsrTimeRstrct_h", "SAM_tUsrTimeRstrct_h", "UsrId")
            ' The single-row DETAIL table SAM_tUsrTimeRstrct_d is stored in
            ' SAM_tUsrTimeRstrctDays, while the ADDRESS grid below stores its rows in a database
            ' table named SAM_tUsrTimeRstrct_d.
            ProcAddTable("SAM_tUsrTimeRstrct_d", "SAM_tUsrTimeRstrctDays")
            ProcAddGrid("ADDRESS", "tAddress", "SAM_tUsrTimeRstrct_d")
        End Sub
    End Class

End Namespace

Namespace WELNONO.SAM_OM

    Public Class OM_BranchEntity
        Inherits WELNONO.SAM.OM.clsOMBase
        Public Sub New()
            ProcSetRecord("SAM_tBrMst", "SAM_tBrMst", "BrId")
            ' Address fields are one extra row, stored in SAM_tAddDetl under the branch's BrId.
            ProcAddTable("SAM_tAddDetl", "SAM_tAddDetl")
        End Sub
    End Class

End Namespace

Namespace WELNONO

    Public Class OM_ChrgBOLnk
        Inherits WELNONO.SAM.OM.clsOMBase
        Public Sub New()
            ' History KeyValue and list IDs join both keys as "PrdID value|PrdChrgID value".
            ProcSetRecord("SAM_tChrgBOLnk", "SAM_tChrgBOLnk", "PrdID", "PrdChrgID")
            ProcAddGrid("ChrgDetls", "TBLCONTROL", "SAM_tChrgBOLnkDetl")
        End Sub
    End Class

    Public Class OM_FMarking
        Inherits WELNONO.SAM.OM.clsOMBase
        Public Sub New()
            ' Three key fields and nothing else; every read and write needs all three filled.
            ProcSetRecord("DEP_tDupCertDetl", "DEP_tDupCertDetl", "BrID", "PrdID", "AcctID")
        End Sub
    End Class

End Namespace
