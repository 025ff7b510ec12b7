Namespace Charting
Partial Module ChartStructures
    Partial Structure LabelSubstitutesType
        ''' <summary>Empties every substitute text and resets the three data kinds.</summary>
        Friend Sub Clear()
            A = Nothing
            B = Nothing
            C = Nothing
            D = Nothing
            DateValue = Nothing
            Distribution = Nothing
            E = Nothing
            F = Nothing
            G = Nothing
            GV = Nothing
            H = Nothing
            I = Nothing
            J = Nothing
            K = Nothing
            L = Nothing
            M = Nothing
            MidX = Nothing
            MidY = Nothing
            Model = Nothing
            N = Nothing
            O = Nothing
            P = Nothing
            Q = Nothing
            R = Nothing
            S = Nothing
            T = Nothing
            T1 = Nothing
            T2 = Nothing
            T3 = Nothing
            T4 = Nothing
            TimeValue = Nothing
            U = Nothing
            V = Nothing
            W = Nothing
            X = Nothing
            XVar = Nothing
            XErr = Nothing
            Y = Nothing
            YVar = Nothing
            YErr = Nothing
            Z = Nothing
            ZVar = Nothing
            ZErr = Nothing
            XVarDataType = Nothing
            YVarDataType = Nothing
            ZVarDataType = Nothing
        End Sub
    End Structure
End Module
End Namespace
