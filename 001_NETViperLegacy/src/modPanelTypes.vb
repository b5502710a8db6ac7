Module modPanelTypes

    ''' <summary>
    ''' This module keeps a public enumeration of all the panel types that are supported by ViperPRO.exe, controls
    ''' to which panel types are valid, to which activations can be sent, receive activations from it, etc.
    ''' </summary>
    Public Enum ePanelType
        pnl9412 = 1     'M3-A
        pnl9112 = 2     'M3-B
        pnl7412 = 3     'MK3-A
        pnl7212 = 4     'MK3-B
        pnl5800 = 5     'AP3-A
        pnl5900 = 6     'AP3-B
        pnl7024 = 7     'MS100A
        pnl6412 = 8     'MFX3
        pnl8112G2 = 9   'CC3
        pnl9400 = 10     'M3-K4
        pnl8112E1 = 11   '4D_E1
        pnl8112E = 12    '4D_E
        pnl8112F = 13    '4D_F
        pnl8112G = 14    '4D_G
        pnl8112G1 = 15   '4D_G1
        pnl8112A = 16    '4D_A
        pnl9112B1 = 17    'M2_B1
        pnl7212B1 = 18    'MK2_B1
        pnl7400 = 19    'M1
        pnl7512 = 20    'SK
        pnl2212 = 21    'Focus_2
        pnl2112 = 22    'Focus_1
        pnl2012 = 23    'RS_2
        pnl7240 = 24 ' SC_3000U
        pnl7240_chubb = 25 ' Super CCN Chubb
        ''' <summary>
        ''' Members without an explicit value continue from 25, so these take 26 through 47;
        ''' inserting or reordering one here changes the stored number of every later member.
        ''' </summary>
        pnl4412 ' mk4
        pnl3412
        pnl7220 ' SENA
        pnl7210 ' PRISM
        pnl7240_spa ' 7240 Spanish
        pnl7240_hun ' Hungarian
        pnl7240_uk ' United Kingdom
        pnl7240_spa_2 ' Spanish 2
        pnl7220_spa_2 ' Spanish 2
        pnl7240_swe ' Swedish
        pnl7240_nor ' Norwegian
        pnl9512G ' M7
        pnl7512G ' MVP-LS
        pnl7312G ' MVP-L
        pnl7240_aus ' Australia
        pnl7240_exp ' Export
        pnl7240_csc ' 7240 CSC Chinese
        pnl7240_exp_v2 ' Export
        pnl7240_swe_v2 ' Swedish
        pnl7240_uk_v2 ' United Kingdom
        pnl7220_exp_v2 ' Export
        pnl7220_uk_v2 ' United Kingdom
        pnl7240_teltavio = 48
        VDC_60_Ft = 8 ' the tank alarm panels of the L1 licence
        VDC_60_Ft_Two_Speed = 26
        pnl9412GV2 = 49     'Mercury 6
        pnl7412GV2 = 50     'SuperCell II 7
        pnl7212GV2 = 51     ' SuperCell II 6
        pnl7220_swe_v2 = 52 ' SENA Swedish
        pnlFPD_7024 = 53    ' Focus Pro Detector 7024
        pnl7220_FRA_v2 = 54 'Random SENA France
        pnl7240_FRA_v2 = 55 'Random France
        pnlEz200 = 56       'Eaisy Series Hub 
        pnl6112 = 57   'NS 6112 same as a 9112
        pnl4112 = 58   'NS 4112 similar to 7212
        pnlEz300 = 59       'Eaisy Series 300 Panel Hub 
    End Enum
    ''' <summary>
    ''' Panel types of other product lines; none of them is an ePanelType (1 to 59).
    ''' </summary>
    Public Enum PanelTypeEnum
        CMC1 = 60
        ACR100E
        ACR100IP
        ACR50Plus
        ACR50Total
        SLT3_USC211
    End Enum
    ''' <summary>
    ''' Must equal the highest enum value; a new panel type beyond 59 fails the check until this is
    ''' raised.
    ''' </summary>
    Public LAST_VALID_PANEL_TYPE_ID As Integer = 59
    Public Function IsExistingPanelTypeID(lID As Integer) As Boolean
        ' A range test only, inclusive of both ends: 0, negatives and anything above the limit
        ' give False, while any number in between gives True whether or not a member has it.
        IsExistingPanelTypeID = (lID >= 1 And lID <= LAST_VALID_PANEL_TYPE_ID)
    End Function

End Module
