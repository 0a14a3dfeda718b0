using System;
using System.Collections.Generic;
using System.IO;
using AbstractPlus.EDITS50Wrapper;
using Xunit;

namespace AbstractPlus.Tests
{
    public class EditsTests
    {
        private const string EditsetTag = "ES0001";
        private const string LayoutTag = "NAACCR21";

        // The metafile the build puts beside the assemblies, named the way Splash names it.
        private static EditsEngine OpenEngine()
        {
            var engine = new EditsEngine();
            engine.Initialize(String.Format("{0}\\Edits\\{1}", AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/', '\\'), "NAACCR21.smf"));
            return engine;
        }

        // A v21 record with Date of Diagnosis (544), Primary Site (554), Laterality (558),
        // Histology (564) and Behavior (568) at their columns.
        private static string Record(string date, string site, string laterality, string histology, string behavior)
        {
            var record = new string(' ', 24194).ToCharArray();
            void Put(int start, string value) => value.CopyTo(0, record, start - 1, value.Length);
            Put(544, date);
            Put(554, site);
            Put(558, laterality);
            Put(564, histology);
            Put(568, behavior);
            return new string(record);
        }

        [Fact]
        public void TheMetafileListsItsEditsetAndEdits()
        {
            var engine = OpenEngine();
            Assert.Equal(new List<string> { "Hospital Reporting" }, engine.GetEditsets());
            Assert.Equal(EditsetTag, engine.GetEditsetTagByName("Hospital Reporting"));
            Assert.Equal(5, engine.GetEdits(EditsetTag).Count);
            Assert.Equal(LayoutTag, engine.GetLayoutTagByName("NAACCR 21"));
            Assert.Equal(new List<int> { 400 }, engine.GetEditFields(engine.GetEditTagByName("Primary Site (NAACCR)")));
        }

        [Fact]
        public void AnEditsetRunPassesAGoodRecordAndReportsTheFailingEdit()
        {
            var engine = OpenEngine();
            Assert.True(engine.LoadEditset(EditsetTag, LayoutTag) > 0);
            Assert.Empty(engine.RunEditset(EditsetTag, LayoutTag, Record("20210315", "C509", "1", "8500", "3"), 0));

            var errors = engine.RunEditset(EditsetTag, LayoutTag, Record("20210315", "X50", "1", "8500", "3"), 0);
            var error = Assert.Single(errors);
            Assert.Equal("Primary Site (NAACCR)", error.EditName);
            Assert.Equal("Error", error.MsgType);
            Assert.Equal("Primary Site is not a valid ICD-O-3 topography code", error.Message);
            var field = Assert.Single(error.ErrorFields);
            Assert.Equal(400, field.FieldNumber);
            Assert.Equal("Primary Site", field.FieldName);
            Assert.Equal(554, field.StartPos);
            Assert.Equal("X50 ", field.Value);
        }

        [Fact]
        public void EditOptionsAndExecuteOptionsLeaveEditsOut()
        {
            var engine = OpenEngine();
            engine.LoadEditset(EditsetTag, LayoutTag);
            string blank = Record("", "", "", "", "");
            // Every edit fails on a blank record; skip-empty (1) leaves them all out.
            Assert.Equal(5, engine.RunEditset(EditsetTag, LayoutTag, blank, 0).Count);
            Assert.Empty(engine.RunEditset(EditsetTag, LayoutTag, blank, (int)EditOptions.SkipEmpty));
            // Laterality fails as a warning, which the suppress-warnings bit drops.
            string badLaterality = Record("20210315", "C509", "7", "8500", "3");
            Assert.Equal("Warning", Assert.Single(engine.RunEditset(EditsetTag, LayoutTag, badLaterality, 0)).MsgType);
            Assert.Empty(engine.RunEditset(EditsetTag, LayoutTag, badLaterality, (int)EditOptions.SuppressWarn));
            // Suppressing the edits of item 400 lets a bad primary site through.
            Assert.Equal("", engine.SuppressEditsByFieldNumber(400, EditsetTag, LayoutTag));
            Assert.Empty(engine.RunEditset(EditsetTag, LayoutTag, Record("20210315", "X50", "1", "8500", "3"), 0));
        }

        [Fact]
        public void EngineErrorsComeBackAsExceptions()
        {
            var missing = new EditsEngine();
            var open = Assert.ThrowsAny<Exception>(() => missing.Initialize(Path.Combine(Path.GetTempPath(), "no-such-metafile.smf")));
            Assert.Contains("no-such-metafile.smf", open.Message);

            var engine = OpenEngine();
            Assert.Contains("no such table", Assert.ThrowsAny<Exception>(() => engine.GetCursorData("select * from EE_Nothing")).Message);
            Assert.Contains("ES9999", Assert.ThrowsAny<Exception>(() => engine.RunEditset("ES9999", LayoutTag, Record("", "", "", "", ""), 0)).Message);
            Assert.Equal(-1, engine.LoadEditset("ES9999", LayoutTag));
        }
    }
}
