''' <summary>
''' Control chart factors indexed by subgroup size, defined for sizes 2 to 25. Sizes 0 and 1 throw.
''' Any other size, including negative ones and sizes above 25, matches no Case, and the getter
''' returns 0.
''' </summary>
Public Class ProcessCapabilityConstants
    ''' <summary>
    ''' Lower range limit factor, LCL = D3 × R̄. It is 0 for sizes up to 6, so the range chart's
    ''' lower limit is 0 there. At size 7 with R̄ 2 the limit is 0.152.
    ''' </summary>
    Public Shared ReadOnly Property D3(ByVal SubGroupSize As Integer) As Decimal
        Get
            ' The argument is matched only against literal Case lists, with no range test. A
            ' negative size or one above 25 leaves the Select without a Return, so the getter
            ' yields the Decimal default of 0 rather than an error.
            Select Case SubGroupSize
                ' Sizes 0 and 1 throw a plain System.Exception with the same message used by every
                ' factor in this class, so a caller catching it cannot tell from the exception
                ' which factor was asked for.
                Case 0, 1
                    Throw New Exception("Invalid Subgroup Size")
                ' Sizes 2 to 6 share one Case and return the same 0 that an out-of-range size
                ' falls through to, so a 0 from D3 alone does not show whether the size was valid.
                Case 2, 3, 4, 5, 6
                    Return 0
                ' Each literal is a Double narrowed to the Decimal return type, which compiles
                ' only with Option Strict Off. The same holds for every Return in this class.
                Case 7
                    Return 0.076
                Case 8
                    Return 0.136
                Case 9
                    Return 0.184
                Case 10
                    Return 0.223
                Case 11
                    Return 0.256
                Case 12
                    Return 0.283
                Case 13
                    Return 0.307
                Case 14
                    Return 0.328
                Case 15
                    Return 0.347
                Case 16
                    Return 0.363
                Case 17
                    Return 0.378
                Case 18
                    Return 0.391
                Case 19
                    Return 0.404
                Case 20
                    Return 0.415
                Case 21
                    Return 0.425
                Case 22
                    Return 0.435
                Case 23
                    Return 0.443
                Case 24
                    Return 0.452
                Case 25
                    ' For every size from 7 to 25, D3 and D4 at that size add up to exactly 2, for
                    ' example 0.459 + 1.541 at 25. The range limits therefore sit symmetric about
                    ' R̄ there, and a change to one table needs the matching change in the other.
                    Return 0.459
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Upper range limit factor, UCL = D4 × R̄. Size 5 with R̄ 2 gives 4.228.
    ''' </summary>
    Public Shared ReadOnly Property D4(ByVal SubGroupSize As Integer) As Decimal
        Get
            ' Any size outside the Case lists returns 0 here, which makes the upper range limit 0
            ' instead of raising an error.
            Select Case SubGroupSize
                Case 0, 1
                    Throw New Exception("Invalid Subgroup Size")
                ' D4 falls as the size grows. At size 2 with R̄ 1.5 the upper limit is 4.9005, and
                ' at size 25 with the same R̄ it is 2.3115.
                Case 2
                    Return 3.267
                Case 3
                    Return 2.575
                Case 4
                    Return 2.282
                Case 5
                    Return 2.114
                Case 6
                    Return 2.004
                Case 7
                    Return 1.924
                Case 8
                    Return 1.864
                Case 9
                    Return 1.816
                Case 10
                    Return 1.777
                Case 11
                    Return 1.744
                Case 12
                    Return 1.717
                Case 13
                    Return 1.693
                Case 14
                    Return 1.672
                Case 15
                    Return 1.653
                Case 16
                    Return 1.637
                Case 17
                    Return 1.622
                Case 18
                    Return 1.609
                Case 19
                    Return 1.596
                Case 20
                    Return 1.585
                Case 21
                    Return 1.575
                Case 22
                    Return 1.565
                Case 23
                    Return 1.557
                Case 24
                    Return 1.548
                Case 25
                    Return 1.541
            End Select
        End Get
    End Property
    ''' <summary>
    ''' R̄ is divided by this to estimate the process standard deviation. Size 5 with R̄ 2.326 gives
    ''' 1.
    ''' </summary>
    Public Shared ReadOnly Property d2(ByVal SubGroupSize As Integer) As Decimal
        Get
            ' Because unmatched sizes return 0, dividing R̄ by this value for a size below 0 or
            ' above 25 raises a DivideByZeroException, since Decimal division by zero throws.
            Select Case SubGroupSize
                Case 0, 1
                    Throw New Exception("Invalid Subgroup Size")
                ' Values rise with the size. At size 2 an R̄ of 2.256 gives an estimate of 2, and
                ' at size 10 an R̄ of 6.156 also gives 2.
                Case 2
                    Return 1.128
                Case 3
                    Return 1.693
                Case 4
                    Return 2.059
                Case 5
                    Return 2.326
                Case 6
                    Return 2.534
                Case 7
                    Return 2.704
                Case 8
                    Return 2.847
                Case 9
                    Return 2.97
                Case 10
                    Return 3.078
                Case 11
                    Return 3.173
                Case 12
                    Return 3.258
                Case 13
                    Return 3.336
                Case 14
                    Return 3.407
                Case 15
                    Return 3.472
                Case 16
                    Return 3.532
                Case 17
                    Return 3.588
                Case 18
                    Return 3.64
                Case 19
                    Return 3.689
                Case 20
                    Return 3.735
                Case 21
                    Return 3.778
                Case 22
                    Return 3.819
                Case 23
                    Return 3.858
                Case 24
                    Return 3.895
                Case 25
                    Return 3.931
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Defined for sizes 2 to 25 and, unlike D3, nonzero from size 2 on.
    ''' </summary>
    Public Shared ReadOnly Property dd3(ByVal SubGroupSize As Integer) As Decimal
        Get
            Select Case SubGroupSize
                Case 0, 1
                    Throw New Exception("Invalid Subgroup Size")
                ' Unlike the other factors, this table is not monotonic. It rises from 0.853 at
                ' size 2 to 0.888 at size 3 and then falls steadily to 0.708 at size 25.
                Case 2
                    Return 0.853
                Case 3
                    Return 0.888
                Case 4
                    Return 0.88
                Case 5
                    Return 0.864
                Case 6
                    Return 0.848
                Case 7
                    Return 0.833
                Case 8
                    Return 0.82
                Case 9
                    Return 0.808
                Case 10
                    Return 0.797
                Case 11
                    Return 0.787
                Case 12
                    Return 0.778
                Case 13
                    Return 0.77
                Case 14
                    Return 0.763
                Case 15
                    Return 0.756
                Case 16
                    Return 0.75
                Case 17
                    Return 0.744
                Case 18
                    Return 0.739
                Case 19
                    Return 0.733
                Case 20
                    Return 0.729
                Case 21
                    Return 0.724
                Case 22
                    Return 0.72
                Case 23
                    Return 0.716
                Case 24
                    Return 0.712
                Case 25
                    ' Size 25 is the last Case, so size 26 returns 0 even though size 25 returns
                    ' 0.708.
                    Return 0.708
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Half-width factor of the X-bar limits, X̿ ± A2 × R̄. Size 5 with X̿ 10 and R̄ 2 gives 11.154
    ''' and 8.846.
    ''' </summary>
    Public Shared ReadOnly Property A2(ByVal SubGroupSize As Integer) As Decimal
        Get
            ' A returned 0 for an unmatched size makes the upper and lower X-bar limits both equal
            ' X̿.
            Select Case SubGroupSize
                Case 0, 1
                    Throw New Exception("Invalid Subgroup Size")
                Case 2
                    ' A2 shrinks as the size grows. At size 2 with X̿ 10 and R̄ 1 the limits are
                    ' 11.88 and 8.12, while at size 25 with the same values they narrow to 10.153
                    ' and 9.847.
                    Return 1.88
                Case 3
                    Return 1.023
                Case 4
                    Return 0.729
                Case 5
                    Return 0.577
                Case 6
                    Return 0.483
                Case 7
                    Return 0.419
                Case 8
                    Return 0.373
                Case 9
                    Return 0.337
                Case 10
                    Return 0.308
                Case 11
                    Return 0.285
                Case 12
                    Return 0.266
                Case 13
                    Return 0.249
                Case 14
                    Return 0.235
                Case 15
                    Return 0.223
                Case 16
                    Return 0.212
                Case 17
                    Return 0.203
                Case 18
                    Return 0.194
                Case 19
                    Return 0.187
                Case 20
                    Return 0.18
                Case 21
                    Return 0.173
                Case 22
                    Return 0.167
                Case 23
                    Return 0.162
                Case 24
                    Return 0.157
                Case 25
                    Return 0.153
            End Select
        End Get
    End Property
End Class
