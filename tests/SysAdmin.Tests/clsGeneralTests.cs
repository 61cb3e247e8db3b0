/*
 * Tests CutNumber, which keeps only the digits of a string and parses them.
 */
using System;
using SysAdmin;
using Xunit;

namespace SysAdmin.Tests
{
    public class clsGeneralTests
    {
        [Fact]
        public void CutNumber_KeepsDigitsAndJoinsThem()
        {
            // Digits 1, 2, 0, 3 join to 1203.
            Assert.Equal(1203, new clsGeneral().CutNumber("A-12/0x3"));
        }

        [Fact]
        public void CutNumber_TextWithoutDigitsThrows()
        {
            Assert.Throws<FormatException>(() => new clsGeneral().CutNumber("no digits"));
        }
    }
}
