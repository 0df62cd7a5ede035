' Defines numeric codes whose values repeat the digits in their names, in blocks by thousands and
' hundreds. The 10000s blocks sit first, then the 20000s blocks from 20001 to 20602. Nothing here
' computes a value, so a renamed or renumbered code no longer matches its twin.
Namespace B1fPT02NsiX1X8
Friend Module ModuleCodes

#Region "Module Declare"
    ''' <summary>
    ''' The 100xx block has gaps: 10001, 10002 and anything above 10008 are not defined.
    ''' </summary>
    Public Const Code10000 = 10000 'Declare PageCommonCodes of Module Business Implant For Sale
    Public Const Code10003 = 10003 ' Declare PageItems Of Module Business Implant For Sale
    Public Const Code10004 = 10004
    Public Const Code10005 = 10005
    Public Const Code10006 = 10006
    Public Const Code10007 = 10007
    Public Const Code10008 = 10008  ' itemCodes - ComponentSet 
    ''' <summary>
    ''' In the 101xx block, 10107 is declared after 10108, so source order does not match numeric
    ''' order.
    ''' </summary>
    Public Const Code10100 = 10100
    Public Const Code10102 = 10102
    Public Const Code10106 = 10106
    Public Const Code10108 = 10108
    Public Const Code10107 = 10107 ' itemCodes
    ''' <summary>
    ''' The 200xx block runs without gaps from 20001 to 20016.
    ''' </summary>
    Public Const Code20001 = 20001 '  search record 
    Public Const Code20002 = 20002  ' Gridview record 
    Public Const Code20003 = 20003  ' Form record 
    Public Const Code20004 = 20004
    Public Const Code20005 = 20005
    Public Const Code20006 = 20006
    Public Const Code20007 = 20007
    Public Const Code20008 = 20008
    Public Const Code20009 = 20009
    Public Const Code20010 = 20010
    Public Const Code20011 = 20011
    Public Const Code20012 = 20012
    Public Const Code20013 = 20013
    Public Const Code20014 = 20014
    Public Const Code20015 = 20015
    Public Const Code20016 = 20016
    ''' <summary>
    ''' The 201xx block runs from 20101 to 20112.
    ''' </summary>
    Public Const Code20101 = 20101
    Public Const Code20102 = 20102
    Public Const Code20103 = 20103
    Public Const Code20104 = 20104
    Public Const Code20105 = 20105
    Public Const Code20106 = 20106
    Public Const Code20107 = 20107
    Public Const Code20108 = 20108
    Public Const Code20109 = 20109
    Public Const Code20110 = 20110
    Public Const Code20111 = 20111
    Public Const Code20112 = 20112
    ''' <summary>
    ''' The 202xx block runs from 20201 to 20210.
    ''' </summary>
    Public Const Code20201 = 20201
    Public Const Code20202 = 20202
    Public Const Code20203 = 20203
    Public Const Code20204 = 20204
    Public Const Code20205 = 20205
    Public Const Code20206 = 20206
    Public Const Code20207 = 20207
    Public Const Code20208 = 20208
    Public Const Code20209 = 20209
    Public Const Code20210 = 20210
    ''' <summary>
    ''' The 203xx block is the only 2xxxx block that starts at 00, running from 20300 to 20304.
    ''' </summary>
    Public Const Code20300 = 20300
    Public Const Code20301 = 20301
    Public Const Code20302 = 20302
    Public Const Code20303 = 20303
    Public Const Code20304 = 20304
    ''' <summary>
    ''' The 204xx block is the largest, running from 20401 to 20422.
    ''' </summary>
    Public Const Code20401 = 20401
    Public Const Code20402 = 20402
    Public Const Code20403 = 20403
    Public Const Code20404 = 20404
    Public Const Code20405 = 20405
    Public Const Code20406 = 20406
    Public Const Code20407 = 20407
    Public Const Code20408 = 20408
    Public Const Code20409 = 20409
    Public Const Code20410 = 20410
    Public Const Code20411 = 20411
    Public Const Code20412 = 20412
    Public Const Code20413 = 20413
    Public Const Code20414 = 20414
    Public Const Code20415 = 20415
    Public Const Code20416 = 20416
    Public Const Code20417 = 20417
    Public Const Code20418 = 20418
    Public Const Code20419 = 20419
    Public Const Code20420 = 20420
    Public Const Code20421 = 20421
    Public Const Code20422 = 20422
    ''' <summary>
    ''' The 205xx block runs from 20500 to 20508.
    ''' </summary>
    Public Const Code20500 = 20500
    Public Const Code20501 = 20501
    Public Const Code20502 = 20502
    Public Const Code20503 = 20503
    Public Const Code20504 = 20504
    Public Const Code20505 = 20505
    Public Const Code20506 = 20506
    Public Const Code20507 = 20507
    Public Const Code20508 = 20508
    ''' <summary>
    ''' The last block holds only 20601 and 20602.
    ''' </summary>
    Public Const Code20601 = 20601
    Public Const Code20602 = 20602
#End Region
End Module
End Namespace
