/*
 * Turns two text blobs, each holding several XML documents separated by the literal marker
 * ENDOFFILE, into one filled HistoricalDataSchema typed data set. The system-data blob is read
 * first: the first fragment that looks like a complete device_state document with an sn element
 * supplies a single controller_history_cnd row. That row's c_i value then acts as a filter, so
 * only data-set fragments containing that text are parsed, and their "h" and "d" tables become ch
 * and hd rows. A local channel id carries the link from each "h" table to the "d" rows that follow
 * it, so the system pass must run before the data-set pass.
 */
using System;
using System.Linq;
using System.Data;
using System.Text.RegularExpressions;

namespace Torlelio.Seldatix.Controller.AegisSeries
{
    /// <summary>
    /// Holds no state; every call builds and returns its own schema instance.
    /// </summary>
    public class HistoricalDataParser
    {
        /// <summary>
        /// Converts the format of the Aegis XML files to the format suitable for Multiflex-based modifications to Seldatix 1.
        /// </summary>
        /// <param name="xmlDataSets">XML data sets.</param>
        /// <param name="xmlSystemData">XML data system.</param>
        /// <returns></returns>
        public static HistoricalDataSchema ConvertAegisDataToMultiflexData(string xmlDataSets, string xmlSystemData)
        {
            // Split the xmlDataSets and xmlSystemData by "ENDOFFILE"
            var dataSets = Regex.Split(xmlDataSets, "ENDOFFILE");
            // With a pattern holding no special characters, Regex.Split acts like a plain string
            // split, so text before the first marker and after the last becomes fragments too;
            // empty or whitespace fragments are expected and are screened out by the checks below.
            var systemData = Regex.Split(xmlSystemData, "ENDOFFILE");

            // A fresh schema is made for each call and is returned even when no fragment matched,
            // leaving its tables empty.
            HistoricalDataSchema historicalData = new HistoricalDataSchema();

            // Get the data for the controller history table, from the
            // system data block.
            HistoricalDataSchema.controller_history_cndDataTable controllerData = historicalData.controller_history_cnd;
            HistoricalDataSchema.controller_history_cndRow controllerRow = controllerData.Newcontroller_history_cndRow();
            using (DataSet xmlDataSet = new DataSet())
            {
                // Find the system data block with the correct data
                foreach (var sysdata in systemData)
                {
                    // Trimming first lets the declaration and closing tag match even with
                    // whitespace or newlines left beside the ENDOFFILE markers.
                    if (sysdata.Trim().StartsWith("<?xml")
                        && sysdata.Trim().EndsWith("</device_state>") && sysdata.Contains("<sn>"))
                    {
                        using (System.IO.StringReader sr = new System.IO.StringReader(sysdata))
                        {
                            xmlDataSet.ReadXml(sr);
                            // Only the first matching fragment is loaded; any later device_state
                            // fragments are ignored.
                            break;
                        }
                    }
                }

                // If no fragment matched, the data set has no tables, so no controller row is
                // added.
                if (xmlDataSet.Tables.Count > 0 && xmlDataSet.Tables[0].Rows.Count > 0)
                {
                    foreach (DataTable table in xmlDataSet.Tables)
                    {
                        switch (table.TableName)
                        {
                            // Only the table named "d" is used; any other tables inferred from the
                            // system block are skipped.
                            case "d":
                                foreach (DataRow row in table.Rows)
                                {
                                    foreach (DataColumn col in table.Columns)
                                    {
                                        switch (col.ColumnName)
                                        {
                                            case "sn":
                                                // The serial number becomes both the row key and
                                                // c_i, and c_i is the text that later selects which
                                                // data-set fragments get parsed.
                                                controllerRow.controller_history_cnd_Id = row["sn"].ToString();
                                                controllerRow.c_i = row["sn"].ToString();
                                                break;
                                            case "s":
                                                controllerRow.dt = row["s"].ToString();
                                                break;
                                            case "t":
                                                controllerRow.c_n = row["t"].ToString();
                                                break;
                                            case "m":
                                                controllerRow.c_m_n = row["m"].ToString();
                                                break;
                                            case "u":
                                                controllerRow.metric_units = row["u"].ToString();
                                                break;
                                            // The "su" column is recognised but its value is
                                            // discarded, like any column not listed here.
                                            case "su":
                                                break;
                                        }
                                    }
                                }
                                // The one row built before the loop is added once, after all "d"
                                // rows are read, so with several "d" rows the later values
                                // overwrite earlier ones.
                                controllerData.Addcontroller_history_cndRow(controllerRow);
                                break;
                        }
                    }
                }

            }

            foreach (var dataset in dataSets)
            {
                // Each fragment gets its own DataSet so tables from different fragments do not
                // mix. The filter below is a plain substring test on the serial text, and reading
                // controller_history_cnd[0] requires the system pass to have added a row; with
                // none, that indexing throws on the first fragment.
                using (DataSet xmlDataSet = new DataSet())
                {
                    // Parse the dataset into a dataset, and then convert it to new xml.
                    if (dataset.Contains(historicalData.controller_history_cnd[0].c_i))
                    {
                        using (System.IO.StringReader sr = new System.IO.StringReader(dataset))
                        {
                            xmlDataSet.ReadXml(sr);
                        }

                        // Both are reset for each fragment; chID is the only link between a
                        // fragment's "h" rows and its "d" rows.
                        string chID = String.Empty;
                        string time = String.Empty;

                        foreach (DataTable table in xmlDataSet.Tables)
                        {
                            switch (table.TableName)
                            {
                                // Location tables are read into the DataSet but not copied
                                // anywhere.
                                case "l":
                                    // We don't really need location data at this point.
                                    break;
                                case "h":
                                    HistoricalDataSchema.chDataTable cntTable = historicalData.ch;
                                    foreach (DataRow row in table.Rows)
                                    {
                                        HistoricalDataSchema.chRow cntRow = cntTable.NewchRow();
                                        // Each channel row points back to the single controller
                                        // row made from the system data.
                                        cntRow.controller_history_cnd_Id = historicalData.controller_history_cnd[0].controller_history_cnd_Id;
                                        foreach (DataColumn col in table.Columns)
                                        {
                                            switch (col.ColumnName)
                                            {
                                                case "n":
                                                    cntRow.chn = row["n"].ToString();
                                                    break;
                                                case "i":
                                                    cntRow.chi = row["i"].ToString();
                                                    cntRow.ch_Id = row["i"].ToString();
                                                    // Each "h" row overwrites chID, so with several
                                                    // channel rows the following "d" rows all get the
                                                    // last channel's id.
                                                    chID = cntRow.ch_Id.ToString();
                                                    break;
                                                case "t":
                                                    // The time value is stored only on the channel row;
                                                    // hd rows take their timestamps from their own "s"
                                                    // column.
                                                    time = row["t"].ToString();
                                                    cntRow.cht = time;
                                                    break;
                                                case "u":
                                                    cntRow.chu = row["u"].ToString();
                                                    break;
                                                case "ah":
                                                    cntRow.chua = row["ah"].ToString();
                                                    break;
                                                case "al":
                                                    cntRow.chla = row["al"].ToString();
                                                    break;
                                                case "p":
                                                    cntRow.t_p = row["p"].ToString();
                                                    break;
                                                case "sc":
                                                    cntRow.chc = row["sc"].ToString();
                                                    break;
                                                case "su":
                                                    cntRow.chus = row["su"].ToString();
                                                    break;
                                                case "sl":
                                                    cntRow.chls = row["sl"].ToString();
                                                    break;
                                            }
                                        }
                                        
                                        cntTable.AddchRow(cntRow);
                                    }
                                    break;
                                // These rows depend on chID having been set by the "h" case
                                // earlier in this fragment's table loop; if no "h" table came
                                // first, ch_Id is the empty string.
                                case "d":
                                    HistoricalDataSchema.hdDataTable dtaTable = historicalData.hd;
                                    foreach (DataRow row in table.Rows)
                                    {
                                        HistoricalDataSchema.hdRow dtaRow = dtaTable.NewhdRow();
                                        // Every data row of the fragment shares this one channel
                                        // id.
                                        dtaRow.ch_Id = chID;
                                        foreach (DataColumn col in table.Columns)
                                        {
                                            switch (col.ColumnName)
                                            {
                                                case "s":
                                                    System.IFormatProvider provider = new System.Globalization.CultureInfo("en-US", true);
                                                    // ParseExact throws a FormatException if the text
                                                    // deviates from this exact pattern, which puts the
                                                    // time first and then day, month and year.
                                                    DateTime timestamp = DateTime.ParseExact(row["s"].ToString(), "HH:mm:ss dd/MM/yyyy", provider);
                                                    // Rewrites the value with year, month and day first
                                                    // and the time last, so "HH:mm:ss dd/MM/yyyy" input
                                                    // becomes "yyyy-MM-dd HH:mm:ss" text.
                                                    dtaRow.dt = timestamp.ToString("yyyy-MM-dd HH:mm:ss");
                                                    break;
                                                case "a":
                                                    dtaRow.av = row["a"].ToString();
                                                    break;
                                                case "m":
                                                    dtaRow.lv = row["m"].ToString();
                                                    break;
                                                case "x":
                                                    dtaRow.mv = row["x"].ToString();
                                                    break;
                                                case "o":
                                                    dtaRow.s = row["o"].ToString();
                                                    break;
                                                // Both "o" and "v" write the same s field, so if a
                                                // table has both columns, the one later in column
                                                // order wins.
                                                case "v":
                                                    dtaRow.s = row["v"].ToString();
                                                    break;
                                            }
                                        }
                                        // Unlike the controller row, a new hd row is made and
                                        // added for each source row.
                                        dtaTable.AddhdRow(dtaRow);
                                    }
                                    break;
                            }
                        }
                    }
                }
            }
            
            // The result holds whatever rows the matched fragments produced; it is not checked for
            // completeness.
            return historicalData;
        }
    }
}
