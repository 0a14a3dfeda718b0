using AbstractPlus.Neoadjuvant;
using Xunit;

namespace AbstractPlus.Tests
{
    public class NeoadjuvantTests
    {
        [Fact]
        public void LookupChoosesTheTableOfTheSiteAndHistology()
        {
            var lookup = new NeoadjuvantLookup();
            Assert.Equal("neoadjuvTherapyRxEffect_Breast", lookup.getLookupTable("C504", "8500", 2021));
            Assert.Equal("neoadjuvTherapyRxEffect_Lung", lookup.getLookupTable("C341", "8140", 2021));
            // The breast melanoma range leaves out C500.
            Assert.Equal("neoadjuvTherapyRxEffect_Breast", lookup.getLookupTable("C501", "8720", 2021));
            Assert.NotEqual("neoadjuvTherapyRxEffect_Breast", lookup.getLookupTable("C500", "8720", 2021));
        }
    }
}
