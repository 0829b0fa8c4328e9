/*
 * Each test writes a tab-separated report into a temp folder, runs the built executable on it with
 * that folder as working directory, then reads back worksheet1 of the workbook saved beside it.
 * The tests check numeric conversion and formats for the single and total layouts, the rows kept
 * from a short report, and that the input file is left untouched.
 */
using System.Diagnostics;
using System.IO;
using OfficeOpenXml;
using Xunit;

// Create-Excel-File run as VELNEZA runs it: "Create-Excel-File.exe xslFile.txt" in a folder that
// holds the tab-separated report (or under another name), then the .xlsx read back.
public class CreateExcelFileTests
{
    static ExcelWorksheet Run(string folder, params string[] lines) => RunOn(folder, "xslFile.txt", lines);

    static ExcelWorksheet RunOn(string folder, string report, params string[] lines)
    {
        Directory.CreateDirectory(folder);
        File.WriteAllLines(Path.Combine(folder, report), lines);
        var start = new ProcessStartInfo(Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "Create-Excel-File.exe"), report)
        {
            WorkingDirectory = folder, UseShellExecute = false, RedirectStandardOutput = true
        };
        using (var tool = Process.Start(start))
        {
            // Draining redirected output before WaitForExit keeps a full pipe from blocking the
            // tool before it exits.
            tool.StandardOutput.ReadToEnd();
            tool.WaitForExit();
        }
        // Mirrors the tool's naming: "xslFile.txt" is read back as "xslFile.xlsx", and "report" as
        // "report.xlsx".
        return new ExcelPackage(new FileInfo(Path.Combine(folder, Path.ChangeExtension(report, ".xlsx")))).Workbook.Worksheets["worksheet1"];
    }

    /// <summary>
    /// The process id keeps concurrent test runs from sharing a folder.
    /// </summary>
    static string Folder(string name) => Path.Combine(Path.GetTempPath(), "cef-" + name + "-" + Process.GetCurrentProcess().Id);

    [Fact]
    public void SingleBoardReportBecomesRowsWithNumbers()
    {
        var sheet = Run(Folder("single"),
            "Load cell info\t",
            "Product ID \t        Date/Time \t        Weight/Force \tUnit\t Temperature (°C)\t",
            "Silo-North          \t15-Dec-2026 10:20:30 \t     125.4   \t  kg    \t         21.5  \t");
        Assert.Equal("Load cell info", sheet.Cells["A1"].Text);
        Assert.Equal("Silo-North", sheet.Cells["A3"].Text.Trim());
        Assert.Equal(125.4, sheet.Cells["C3"].GetValue<double>(), 3);
        // "125.4" has one digit after the point, so GetWeightFormat yields "0.0".
        Assert.Equal("0.0", sheet.Cells["C3"].Style.Numberformat.Format);
        Assert.Equal(21.5, sheet.Cells["E3"].GetValue<double>(), 3);
        Assert.Equal("kg", sheet.Cells["D3"].Text.Trim());
    }

    [Fact]
    public void TotalReportHasOneRowPerBoardAndTheTotal()
    {
        var sheet = Run(Folder("total"),
            "All 2 load cell(s) info\t",
            "Date/Time:  15-Dec-2026 10:20:30\t",
            "Product ID \t Weight/Force\t  Unit \t Temperature (°C)\t",
            "",
            "Silo-North          \t     125.4   \t  kg    \t         21.5  \t",
            "Silo-South          \t      98.70   \t  kg    \t         22.0  \t",
            "                    \t               \t",
            "Total:    \t     224.1   \t  kg    \t");
        Assert.Equal(125.4, sheet.Cells["B5"].GetValue<double>(), 3);
        // "98.70" keeps its trailing zero, giving two decimals and format "0.00".
        Assert.Equal("0.00", sheet.Cells["B6"].Style.Numberformat.Format);
        Assert.Equal(22.0, sheet.Cells["D6"].GetValue<double>(), 3);
        // Eight lines give loop = 2, so the last two lines land in rows 7 and 8.
        Assert.Equal("Total:", sheet.Cells["A8"].Text.Trim());
        Assert.Equal(224.1, sheet.Cells["B8"].GetValue<double>(), 3);
    }

    [Fact]
    public void ShortReportKeepsTheLinesItHas()
    {
        var sheet = Run(Folder("short"), "Load cell info\t", "Product ID \t Date/Time \t");
        Assert.Equal("Load cell info", sheet.Cells["A1"].Text);
        Assert.Equal("Product ID", sheet.Cells["A2"].Text.Trim());
        // With only two lines, StartSingle throws at line[2] and catches it, but rows 1 and 2 are
        // already loaded and still saved.
        Assert.Null(sheet.Cells["A3"].Value);
    }

    [Fact]
    public void AReportNamedWithoutTxtIsKeptBesideItsWorkbook()
    {
        var folder = Folder("named");
        var sheet = RunOn(folder, "report", "Load cell info\t", "Product ID \t Date/Time \t");
        Assert.Equal("Load cell info", sheet.Cells["A1"].Text);
        // The report keeps its content because the workbook is written to a separate
        // "report.xlsx".
        Assert.Equal("Load cell info\t", File.ReadAllLines(Path.Combine(folder, "report"))[0]);
    }
}
