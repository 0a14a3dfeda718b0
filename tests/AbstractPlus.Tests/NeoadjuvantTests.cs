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

        [Fact]
        public void SoftTissueTakesTheHistologiesOfItsNerveAndSpinalCordLists()
        {
            var lookup = new NeoadjuvantLookup();
            // A cranial nerve takes 9045-9063; the spinal cord takes 9020 and 9231, not the codes
            // between them.
            Assert.Equal("neoadjuvTherapyRxEffect_Thymus_Soft_Tissue", lookup.getLookupTable("C722", "9050", 2021));
            Assert.NotEqual("neoadjuvTherapyRxEffect_Thymus_Soft_Tissue", lookup.getLookupTable("C723", "9120", 2021));
        }
    }
}
