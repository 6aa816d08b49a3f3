/*
 * Checks CitadRegex's format tests for relation numbers and amounts: whole numbers keep leading
 * zeros but take no sign, spaces pass IsAlphaNumericEx but a quote does not, and IsInteger rejects
 * decimals and null.
 */
using CITAD.Common;
using Xunit;

namespace CITAD.Tests
{
    public class CitadRegexTests
    {
        [Fact]
        public void RelationNumberAndAmountChecksAcceptOnlyTheirFormat()
        {
            Assert.True(CitadRegex.IsWholeNumber("000123"));
            Assert.False(CitadRegex.IsWholeNumber("-12"));
            Assert.True(CitadRegex.IsAlphaNumericEx("AB00042 XY"));
            Assert.False(CitadRegex.IsAlphaNumericEx("AB'1"));
            Assert.True(CitadRegex.IsInteger("150000"));
            Assert.False(CitadRegex.IsInteger("1.5"));
            Assert.True(CitadRegex.IsNumber("2.5"));
            Assert.False(CitadRegex.IsInteger(null));
        }
    }
}
