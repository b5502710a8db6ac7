' Default DAO.DBEngine and NET_RpsTLB.IString instances, created once and shared across the
' assembly.
Option Strict Off
Option Explicit On

Module UpgradeSupport
    Friend DAODBEngine_definst As New DAO.DBEngine
    Friend RpsTLBIString_definst As New NET_RpsTLB.IString
End Module
