using System;
using System.Linq;
using AbstractPlus.TNM9;
using Xunit;

namespace AbstractPlus.Tests
{
    public class TNM9Tests
    {
        [Fact]
        public void SsdisOfTheBreastSchemaComeWithTheirTitles()
        {
            var ssdi = new SSDI { DXYear = "2019", TNMEdition = "8" };
            int error = 0;
            string id = ssdi.GetTNMSchemaID("C504", "8500", "3", "2", "055", "", "", IntPtr.Zero, 0, ref error);
            Assert.Equal(0, error);
            Assert.Equal("48.1", id);

            ssdi.TNMSchemas = new TNM9Helper().GetSchemas("tnm");
            int index = ssdi.GetTNMSchemaIndex(id);
            var items = ssdi.GetTNMSSDIs(index);
            Assert.Equal(new[] { 3827, 3915, 3855, 3882, 3922 }, items.Select(i => i.NAACCRItemNumber));
            Assert.Equal("Estrogen Receptor Summary", items[0].Title);
            Assert.Equal(-1, ssdi.GetTNMSchemaIndex("99.9"));
            Assert.True(ssdi.GetTNMTableIndex(index, 3937) < 0);   // a lung SSDI has no breast table
        }

        [Fact]
        public void AMissingDiscriminatorIsReported()
        {
            var ssdi = new SSDI { DXYear = "2019" };
            int error = 0;
            ssdi.GetEODSchemaID("C161", "8140", "3", "1", "060", "", "", IntPtr.Zero, 0, ref error);
            Assert.Equal(12, error);   // schema discriminator 1 missing
        }
    }
}
