/*
 * Flags enum where A is zero and B through X each set one bit, from 1 up to 4194304. Later members
 * reuse or combine bits: Y equals L, AB equals Q, and EB is B through F together.
 */
using System;

namespace A
{
    [Flags]
    internal enum AI
    {
        A = 0,
        B = 1,
        C = 2,
        D = 4,
        E = 8,
        F = 16,
        G = 32,
        H = 64,
        I = 128,
        J = 256,
        K = 512,
        L = 1024,
        M = 2048,
        N = 4096,
        O = 8192,
        P = 16384,
        Q = 32768,
        R = 65536,
        S = 131072,
        T = 262144,
        U = 524288,
        V = 1048576,
        W = 2097152,
        X = 4194304,
        Y = 1024,
        Z = 264288,
        AB = 32768,
        BB = 28800,
        CB = 768,
        DB = 1792,
        EB = 31,
        FB = 327679
    }
}
