' Declares two enumerations in the shared module, each numbering its members consecutively from 1.
Option Strict Off
Option Explicit On

Imports System

Partial Module TableInformation

    Public Enum TP
        ''' <summary>
        ''' Starting at 1 leaves 0, the default of an unset variable, matching no member;
        ''' Table_Row_Headers ends at 13.
        ''' </summary>
        Table_Name = 1
        Start_Position
        Element_Size
        Factor
        Units
        Column_Count
        Row_Count
        Row_Header_Step
        Row_Header_Start
        AllowNegative
        Table_Description
        Table_Column_Headers
        Table_Row_Headers
    End Enum

    Public Enum RT
        ''' <summary>
        ''' Also starts at 1, so ret_PEEnableTPS is 13.
        ''' </summary>
        ret_FlashCRC = 1
        ret_OSIDLoc
        ret_YearModel
        ret_MBTSLoc
        ret_GFSLoc
        ret_MAFLoc
        ret_VELoc
        ret_VERowCount
        ret_PEvsTPS
        ret_PEDelayvsTPS
        ret_BasePEAF
        ret_PERPMvsTime
        ret_PEEnableTPS
    End Enum


End Module
