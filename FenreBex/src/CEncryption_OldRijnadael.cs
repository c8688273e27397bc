/*
 * Holds the fields of one part of a partial class: two groups of five Int32 arrays, one more Int32
 * array, a single Int32 and a constant.
 */
using System;
using System.Security.Cryptography;

namespace FenreBex
{
     public partial class CEncryption_OldRijnadael
    {
        private Int32[] Te0;
        private Int32[] Te1;
        private Int32[] Te2;
        private Int32[] Te3;
        private Int32[] Te4;

        private Int32[] Td0;
        private Int32[] Td1;
        private Int32[] Td2;
        private Int32[] Td3;
        private Int32[] Td4;

        private Int32[] rco;

        private Int32 Nr;

        /// <summary>
        /// The value is four million, fixed at compile time and shared by every instance.
        /// </summary>
        private const Int32 MaxFileChunkSize = 4000000;
    }
}
