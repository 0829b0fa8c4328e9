/*
 * Turns a tab-separated text report into an .xlsx workbook with EPPlus. Main has Init read every
 * input line into the shared line array, then creates a package with three sheets. It picks one of
 * two layouts from keywords in the first line, fills the first sheet from the text, and then
 * saves. Each text line is split on tabs and loaded as one row of strings. Some cells are then
 * parsed again into numbers, with display formats that keep as many decimals as the text had.
 */
using System;
using System.IO;
using OfficeOpenXml;
using OfficeOpenXml.Style;
using System.Collections.Generic;

namespace Create_Excel_File
{
	class Program {
		/// <summary>
		/// Printed by Main after the sheets are created and before the layout runs.
		/// </summary>
		string Version = "V1.01";
		/// <summary>
		/// The default input and output names are used only when no argument is given.
		/// </summary>
		string txtFile = "txtFile.txt";
		string xlsxFile = "xslFile.xlsx";
		ExcelPackage excel;
		/// <summary>
		/// Holds every input line. Init fills it, and both layouts index into it directly.
		/// </summary>
		string[] line;
		/// <summary>
		/// Reused for each row: it holds the tab-separated fields of the line being loaded.
		/// </summary>
		string[] splitted;
		char tab = '\t';

		static void Main(string[] args) {
			Program pr = new Program();
			if (args.Length != 0) {
				if (args[0] != "") {
					Console.WriteLine(args[0]);
				}
			}
			// Init has to run before the keyword test below, because that test reads line[0]. An
			// unreadable input file throws here, outside any catch, so nothing is saved.
			pr.Init(args);
			pr.excel = new ExcelPackage();
			pr.excel.Workbook.Worksheets.Add("worksheet1");
			pr.excel.Workbook.Worksheets.Add("worksheet2");
			pr.excel.Workbook.Worksheets.Add("worksheet3");
			Console.WriteLine(pr.Version);
			Console.WriteLine("Create_Excel_File - ");
			// A first line with any of these keywords marks a multi-row report; anything else is
			// treated as a three-line report.
			if (pr.line[0].Contains("Total") || pr.line[0].Contains("All ") || pr.line[0].Contains("cell(s)")) {
				pr.StartTotal();
			} else {
				pr.StartSingle();
			}
			// Saving runs even when a layout method caught an error, so a partly filled workbook
			// is still written.
			pr.SaveExcelFile();
		}
		void Init(string[] args) {
			if (args.Length != 0) {
				txtFile = args[0];
				// The output takes the input's name with the extension ".xlsx", so the workbook never
				// overwrites the report it is made from.
				xlsxFile = Path.ChangeExtension(txtFile, ".xlsx");
			}
			line = File.ReadAllLines(txtFile);
		}

		/// <summary>
		/// Copies the first three lines to rows 1–3. It then turns C3 and E3 into numbers, turns F3
		/// into a number when it starts with two digits, and sets column widths and alignments for
		/// six columns.
		/// </summary>
		void StartSingle() {
			try {
				splitted = line[0].Split(tab);
				ExcelWorksheet worksheet = excel.Workbook.Worksheets["Worksheet1"];
				worksheet.Column(1).Width = 15;
				worksheet.Column(2).Width = 21;
				worksheet.Column(3).Width = 14;
				worksheet.Column(4).Width = 8;
				worksheet.Column(5).Width = 19;
				worksheet.Column(6).Width = 15;
				List<string[]> data = new List<string[]>();


				data.Add(splitted);
				// For example, a line with six fields becomes "A1:F1", one cell per field.
				string cellRange = GetRowRange(splitted, "A", 1);
				worksheet.Cells[cellRange].LoadFromArrays(data);
				data.Clear();

				splitted = line[1].Split(tab);
				data.Add(splitted);
				cellRange = GetRowRange(splitted, "A", 2);
				worksheet.Cells[cellRange].LoadFromArrays(data);
				data.Clear();

				splitted = line[2].Split(tab);
				data.Add(splitted);
				cellRange = GetRowRange(splitted, "A", 3);
				worksheet.Cells[cellRange].LoadFromArrays(data);

				// If any conversion below fails, the rest of this block is skipped. The message is
				// printed, and the alignments after the block still run.
				try {
					string valueAsString = worksheet.Cells["C3"].Value.ToString().Trim();
					// float.Parse with no provider uses the current culture's decimal separator.
					// GetWeightFormat, however, looks only for '.'.
					float value = float.Parse(valueAsString);
					string Format = GetWeightFormat(valueAsString);
					worksheet.Cells["C3"].Value = value;
					worksheet.Cells["C3"].Style.Numberformat.Format = Format;

					valueAsString = worksheet.Cells["E3"].Value.ToString().Trim();
					value = float.Parse(valueAsString);
					worksheet.Cells["E3"].Value = value;
					worksheet.Cells["E3"].Style.Numberformat.Format = "0.0";

					valueAsString = worksheet.Cells["F3"].Value.ToString().Trim();
					// F3 needs at least two characters; a shorter value throws and is reported by
					// the inner catch.
					char c1 = valueAsString[0];
					char c2 = valueAsString[1];
					if (Char.IsNumber(c1) && Char.IsNumber(c2)) {
						// For example, "07" is stored as 7 and shown as "07" by the "00" format.
						worksheet.Cells["F3"].Value = int.Parse(valueAsString);
						worksheet.Cells["F3"].Style.Numberformat.Format = "00";
					} else {
						worksheet.Cells["F3"].Value = valueAsString;
					}
					worksheet.Cells["F3"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
				} catch (Exception ex) {
					Console.WriteLine(ex.Message);
				}
				worksheet.Cells["B2"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Left;
				worksheet.Cells["B3"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Left;
				worksheet.Cells["C2"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Right;
				worksheet.Cells["C3"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Right;
				worksheet.Cells["D2"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
				worksheet.Cells["D3"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
				worksheet.Cells["E2"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
				worksheet.Cells["E3"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
				worksheet.Cells["F2"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
				worksheet.Cells["F3"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
			} catch (Exception ee) {
				Console.WriteLine(ee.Message);
			}
		}

		void SaveExcelFile() {
			try {
				Console.WriteLine(xlsxFile);
				excel.SaveAs(new FileInfo(xlsxFile));
			} catch (Exception ex) {
				Console.WriteLine("SaveExcelFile(): " + ex.Message);
			}
		}

		/// <summary>
		/// Builds an "A&lt;row&gt;:&lt;lastcol&gt;&lt;row&gt;" range wide enough for one split
		/// line.
		/// </summary>
		string GetRowRange(string[] data, string ColumnName, int RowNr) {
			// The last column letter is the character with code data.Length + 64. For example, 6
			// fields give 70, which is 'F'. Since only a single letter is produced, the letters
			// run from A to Z for 1 to 26 fields.
			string row = RowNr.ToString();
			return ColumnName + row + ":" + Char.ConvertFromUtf32(data.Length + 64) + row;
		}

		void StartTotal() {
			try {
				splitted = line[0].Split(tab);
				ExcelWorksheet worksheet = excel.Workbook.Worksheets["Worksheet1"];
				worksheet.Column(1).Width = 15;
				worksheet.Column(2).Width = 16;
				worksheet.Column(3).Width = 8;
				worksheet.Column(4).Width = 19;
				worksheet.Column(5).Width = 15;
				List<string[]> data = new List<string[]>();


				data.Add(splitted);
				string cellRange = GetRowRange(splitted, "A", 1);
				worksheet.Cells[cellRange].LoadFromArrays(data);
				data.Clear();

				splitted = line[1].Split(tab);
				data.Add(splitted);
				cellRange = GetRowRange(splitted, "A", 2);
				worksheet.Cells[cellRange].LoadFromArrays(data);
				data.Clear();

				splitted = line[2].Split(tab);
				data.Add(splitted);
				cellRange = GetRowRange(splitted, "A", 3);
				worksheet.Cells[cellRange].LoadFromArrays(data);
				data.Clear();

				// Row 5 is written here and again by the loop's first pass, or by the footer load
				// below when the loop does not run.
				splitted = line[4].Split(tab);
				data.Add(splitted);
				cellRange = GetRowRange(splitted, "A", 5);
				worksheet.Cells[cellRange].LoadFromArrays(data);

				int loop = line.Length - 6;
				for (int i = 0; i < loop; i++) {
					data.Clear();
					splitted = line[4 + i].Split(tab);
					data.Add(splitted);
					cellRange = GetRowRange(splitted, "A", 5 + i);
					worksheet.Cells[cellRange].LoadFromArrays(data);
					worksheet.Cells["B" + (5 + i)].Style.HorizontalAlignment = ExcelHorizontalAlignment.Right;
					worksheet.Cells["D" + (5 + i)].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
					try {
						// Column B holds the weight and D a value shown with one decimal. E is
						// made numeric only when its first two characters are digits, as with F3
						// in the single layout.
						string valueAsString = worksheet.Cells["B" + (5 + i)].Value.ToString().Trim();
						float value = float.Parse(valueAsString);
						string Format = GetWeightFormat(valueAsString);
						worksheet.Cells["B" + (5 + i)].Value = value;
						worksheet.Cells["B" + (5 + i)].Style.Numberformat.Format = Format;

						valueAsString = worksheet.Cells["D" + (5 + i)].Value.ToString().Trim();
						value = float.Parse(valueAsString);
						worksheet.Cells["D" + (5 + i)].Value = value;
						worksheet.Cells["D" + (5 + i)].Style.Numberformat.Format = "0.0";

						valueAsString = worksheet.Cells["E" + (5 + i)].Value.ToString().Trim();
						char c1 = valueAsString[0];
						char c2 = valueAsString[1];
						if (Char.IsNumber(c1) && Char.IsNumber(c2)) {
							worksheet.Cells["E" + (5 + i)].Value = int.Parse(valueAsString);
							worksheet.Cells["E" + (5 + i)].Style.Numberformat.Format = "00";
						} else {
							worksheet.Cells["E" + (5 + i)].Value = valueAsString;
						}
						worksheet.Cells["E" + (5 + i)].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
					} catch (Exception ex) {
						Console.WriteLine(ex.Message);
					}
				}
				// The two footer rows get right-aligned B cells. Only the last row's B value is
				// parsed below.
				worksheet.Cells["B" + (5 + loop)].Style.HorizontalAlignment = ExcelHorizontalAlignment.Right;
				worksheet.Cells["B" + (6 + loop)].Style.HorizontalAlignment = ExcelHorizontalAlignment.Right;
				data.Clear();
				splitted = line[4 + loop].Split(tab);
				data.Add(splitted);
				cellRange = GetRowRange(splitted, "A", 5 + loop);
				worksheet.Cells[cellRange].LoadFromArrays(data);
				data.Clear();
				splitted = line[5 + loop].Split(tab);
				data.Add(splitted);
				cellRange = GetRowRange(splitted, "A", 6 + loop);
				worksheet.Cells[cellRange].LoadFromArrays(data);
				// If the total cannot be parsed, control jumps to the outer catch, and the header
				// alignments after this are skipped.
				string totalWeightAsString = worksheet.Cells["B" + (6 + loop)].Value.ToString().Trim();
				float totalWeight = float.Parse(totalWeightAsString);
				string WeightFormat = GetWeightFormat(totalWeightAsString);
				worksheet.Cells["B" + (6 + loop)].Value = totalWeight;
				worksheet.Cells["B" + (6 + loop)].Style.Numberformat.Format = WeightFormat;

				worksheet.Cells["B2"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Right;
				worksheet.Cells["B3"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Right;
				worksheet.Cells["C2"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
				worksheet.Cells["C3"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Center;
				worksheet.Cells["D2"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Left;
				worksheet.Cells["D3"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Left;
				worksheet.Cells["E2"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Left;
				worksheet.Cells["E3"].Style.HorizontalAlignment = ExcelHorizontalAlignment.Left;
			} catch (Exception ee) {
				Console.WriteLine(ee.Message);
			}
		}
		/// <summary>
		/// Builds a format with as many zeros after the point as the text has. For example,
		/// "12.340" has '.' at index 2, Substring gives ".340", so nr is 3 and the format is
		/// "0.000". Text with no '.' gives "0".
		/// </summary>
		string GetWeightFormat(string WeightAsString) {
			int idx = WeightAsString.IndexOf(".");
			string Format = "0";
			if (idx >= 0) {
				int nr = WeightAsString.Substring(idx).Length - 1;
				Format = "0." + new String('0', nr);
			}
			return Format;
		}
	}
}
