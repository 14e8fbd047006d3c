/*
 * Lists transaction status conditions as single-bit long values that can be OR-ed together, for
 * example Finalized | ReceiptPrinted = 4 + 128 = 132; bits 256, 512 and 16384 have no member.
 */
using System;
using RENVATEC.Utilities;

namespace Brinofen.POS.Radiant
{
    internal enum TransactionStatus : long
    {
        [EnumClassName ("Not Initialized" )]
        NotInitialized = 1,
        [EnumClassName ("In Progress" )]
        InProgress = 2,
        [EnumClassName ("Finalized" )]
        Finalized = 4,
        [EnumClassName ("Cancelled" )]
        Cancelled = 8,
        [EnumClassName ("Stored" )]
        Stored = 16,
        [EnumClassName ("Recalled" )]
        Recalled = 32,
        [EnumClassName ("Refunded" )]
        Refunded = 64,
        [EnumClassName ("Receipt Printed" )]
        ReceiptPrinted = 128,
        /// <summary>
        /// Values jump from 128 to 1024 here, so a new status placed in between must take 256 or
        /// 512 to stay a single bit.
        /// </summary>
        [EnumClassName ("Waiting for Tip" )]
        WaitingforTip = 1024,
        [EnumClassName ("Combined" )]
        Combined = 2048,
        [EnumClassName ("Aborted" )]
        Aborted = 4096,
        [EnumClassName ("Captured" )]
        Captured = 8192,
        [EnumClassName ("Transaction Fired" )]
        Fired = 32768,
        [EnumClassName ("Web Cancelled" )]
        WebCancelled = 65536,
        [EnumClassName ("Manual Fire" )]
        ManualFire = 131072
    }
}
