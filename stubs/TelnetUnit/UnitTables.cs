// Stand-in for a radio unit: the attribute table and the antenna-alignment scan results that its
// telnet commands print. The scan (RSS per beam, chain and sample, peaks and their throughput) is
// computed from the attribute values, so the tables follow NUM_OF_PEAKS, the angle resolution,
// the sample count, the minimum angle distance between peaks, TX power and bandwidth.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace TelnetUnit
{
    public class UnitTables
    {
        /// <summary>"group,attribute" -> value, as `getattr group, attribute[, index]` reads it.</summary>
        public readonly Dictionary<string, int> Attributes = new Dictionary<string, int>
        {
            { "46336,1620", 12 },   // alignment final manual angle [deg]
            { "36864,645", 20 },    // TX power per chain [dBm]
            { "36864,803", 40 },    // channel bandwidth [MHz]
            { "36864,679", 5800 },  // current frequency [MHz]
            { "46336,1635", 5 },    // max number of angle pairs (peaks)
            { "46336,1633", 3 },    // samples per beam
            { "46336,1636", 6 },    // min angle difference between RSS peaks [deg]
            { "46336,1632", 3 },    // scanning resolution [deg]
            { "46336,1637", 10 },   // max mechanical angle shift [deg]
            { "46336,1627", 3 },    // alignment state (7 = scanning)
            // 1621-1626 and 1652 (last report) are filled in from the best peak by Scan().
        };

        private const int StartAngle = -30, StopAngle = 30, Chains = 2, TestDurationMs = 1000;
        private const string Sep = "\r\n===================================================================================================================================\r\n  ";
        private const string PeakSep = "\r\n===========================\r\n  ";
        private static readonly int[] RateMbps20 = { 13, 26, 39, 52, 78, 104, 117, 130, 156, 173 }; // 2 streams, 20 MHz

        private int[] m_angles;
        private int[,,,] m_samples;   // chain, hbs index, hsu index, sample
        private int[,,] m_median;     // chain, hbs index, hsu index
        private List<Peak> m_peaks;
        private Peak m_best;

        private class Peak
        {
            public int H, C, Rss;
            public int[] ChainRss = new int[Chains], Lna = new int[Chains];
            public int McsDl, McsUl, TputDl, TputUl;
        }

        public UnitTables()
        {
            Scan();
        }

        public string Execute(string line)
        {
            lock (this)
            {
                string[] words = line.Split(new[] { ' ' }, 2, StringSplitOptions.RemoveEmptyEntries);
                switch (words[0])
                {
                    case "getattr":
                        return GetAttr(words.Length > 1 ? words[1] : "");
                    case "BSA_PrintPeaksTable":
                        return PeaksTable();
                    case "BSA_PrintRssTable":
                        return words.Length > 1 && words[1].Trim() == "1" ? RawRssTables() + "\r\n" + MedianRssTables() : MedianRssTables();
                    default:
                        return "Unknown command: " + words[0] + "\r\n";
                }
            }
        }

        private string GetAttr(string args)
        {
            string[] parts = args.Replace(" ", "").Split(',');
            int value;
            if (parts.Length < 2 || !Attributes.TryGetValue(parts[0] + "," + parts[1], out value))
                return "Error: no attribute " + args + "\r\n";
            return "The value in dec is: " + value + "\r\n";
        }

        /// <summary>Runs the bidirectional scan over the angle grid from the current attribute values.</summary>
        public void Scan()
        {
            int step = Attributes["46336,1632"], samples = Attributes["46336,1633"], txPower = Attributes["36864,645"];
            int n = (StopAngle - StartAngle) / step + 1;
            m_angles = Enumerable.Range(0, n).Select(i => StartAngle + i * step).ToArray();
            m_samples = new int[Chains, n, n, samples];
            m_median = new int[Chains, n, n];
            for (int ch = 0; ch < Chains; ch++)
                for (int i = 0; i < n; i++)
                    for (int j = 0; j < n; j++)
                    {
                        int h = m_angles[i], c = m_angles[j];
                        // Main lobe where both antennas face each other, a side lobe elsewhere; 62 dB path loss.
                        double main = txPower - 62 - 0.7 * (Math.Abs(h - 6) + Math.Abs(c + 3));
                        double side = txPower - 76 - 0.7 * (Math.Abs(h + 18) + Math.Abs(c - 15));
                        int rss = (int)Math.Round(Math.Max(-95, Math.Max(main, side))) - 2 * ch;
                        for (int s = 0; s < samples; s++)
                            m_samples[ch, i, j, s] = rss + (((h * 31 + c * 17 + s * 7 + ch * 5) % 5) + 5) % 5 - 2;
                        int[] sorted = Enumerable.Range(0, samples).Select(s => m_samples[ch, i, j, s]).OrderBy(v => v).ToArray();
                        m_median[ch, i, j] = sorted[samples / 2];
                    }
            FindPeaks();
        }

        private void FindPeaks()
        {
            int n = m_angles.Length, minDiff = Attributes["46336,1636"], count = Attributes["46336,1635"];
            int cbw = Attributes["36864,803"];
            var beams = from i in Enumerable.Range(0, n)
                        from j in Enumerable.Range(0, n)
                        orderby m_median[0, i, j] + m_median[1, i, j] descending, i, j
                        select new { i, j };
            m_peaks = new List<Peak>();
            foreach (var b in beams)
            {
                if (m_peaks.Count == count)
                    break;
                int h = m_angles[b.i], c = m_angles[b.j];
                if (m_peaks.Any(p => Math.Max(Math.Abs(p.H - h), Math.Abs(p.C - c)) < minDiff))
                    continue;
                Peak peak = new Peak { H = h, C = c };
                for (int ch = 0; ch < Chains; ch++)
                {
                    peak.ChainRss[ch] = m_median[ch, b.i, b.j];
                    peak.Lna[ch] = peak.ChainRss[ch] < -50 ? 1 : 0; // high-gain LNA for weak signals
                }
                peak.Rss = peak.ChainRss.Max();
                peak.McsDl = Math.Max(0, Math.Min(9, (peak.ChainRss.Min() + 82) / 4));
                peak.McsUl = Math.Max(0, peak.McsDl - 1);
                peak.TputDl = RateMbps20[peak.McsDl] * cbw / 20;
                peak.TputUl = RateMbps20[peak.McsUl] * cbw / 20;
                m_peaks.Add(peak);
            }
            m_best = m_peaks.OrderByDescending(p => p.TputDl + p.TputUl).First();
            Attributes["46336,1621"] = m_best.TputUl;
            Attributes["46336,1622"] = m_best.TputDl;
            Attributes["46336,1623"] = m_best.ChainRss[0];
            Attributes["46336,1624"] = m_best.ChainRss[1];
            Attributes["46336,1625"] = -100; // no third chain
            Attributes["46336,1652"] = m_best.McsUl;
            Attributes["46336,1626"] = m_best.McsDl;
        }

        private string PeaksTable()
        {
            StringBuilder sb = new StringBuilder("BSA peaks table");
            sb.Append(PeakSep).Append("HBS Angle | HSU Angle | RSS |").Append(PeakSep);
            sb.Append(string.Join("\r\n  ", m_peaks.Select(p => string.Format("{0,3} | {1,3} | {2,4} |", p.H, p.C, p.Rss))));
            sb.Append("\r\n\r\nTotal LPE Time: ").Append(m_peaks.Count * TestDurationMs).Append(" ms\r\n\r\n");
            sb.Append("Peaks Results\r\n---------------------------------------------\r\n");
            sb.Append("  Throughput test of each peak\r\n---------------------------------------------\r\n");
            sb.Append(" # | Config | Angles | RSS | LNA | MCS | PER | Tput DL | Tput UL | Agg Tput | Duration[ms] |\r\n");
            for (int i = 0; i < m_peaks.Count; i++)
                sb.Append(ResultRow(i)).Append("\r\n");
            sb.Append("\r\nBest Peak:\r\n").Append(ResultRow(m_peaks.IndexOf(m_best))).Append("\r\n");
            return sb.ToString();
        }

        private string ResultRow(int i)
        {
            Peak p = m_peaks[i];
            return string.Format(" {0} | 2x2 | {1}/{2} | {3}/{4} | {5}/{6} | {7}/{8} | 0 | {9} | {10} | {11} | {12} |",
                i + 1, p.H, p.C, p.ChainRss[0], p.ChainRss[1], p.Lna[0], p.Lna[1], p.McsDl, p.McsUl,
                p.TputDl, p.TputUl, p.TputDl + p.TputUl, TestDurationMs);
        }

        private string ColumnHeader()
        {
            return "|" + string.Concat(m_angles.Select(a => string.Format("{0,4}|", a)));
        }

        private string Rows(Func<int, int, int> rss)
        {
            return string.Join("\r\n", Enumerable.Range(0, m_angles.Length).Select(i =>
                string.Format("{0,4}|", m_angles[i]) + string.Concat(Enumerable.Range(0, m_angles.Length).Select(j => string.Format("{0,4}|", rss(i, j))))));
        }

        /// <summary>Per chain: the HBS angle in rows, the HSU angle in columns, the median RSS of the samples.</summary>
        private string MedianRssTables()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("BSA RSS median table (median of ").Append(Attributes["46336,1633"]).Append(" samples)\r\n");
            sb.Append("HBS angle in rows, HSU angle in columns [deg], RSS [dBm]\r\n");
            for (int ch = 0; ch < Chains; ch++)
            {
                int chain = ch;
                sb.Append("\r\nChain ").Append(ch).Append("\r\n").Append(ColumnHeader()).Append(Sep);
                sb.Append(Rows((i, j) => m_median[chain, i, j])).Append("\r\n");
            }
            return sb.ToString();
        }

        /// <summary>Per chain and sample: the raw RSS, with the LNA setting of that sample.</summary>
        private string RawRssTables()
        {
            StringBuilder sb = new StringBuilder("BSA RSS raw tables\r\n");
            for (int ch = 0; ch < Chains; ch++)
            {
                sb.Append("\r\nChain ").Append(ch).Append("\r\n");
                for (int s = 0; s < Attributes["46336,1633"]; s++)
                {
                    int chain = ch, sample = s;
                    sb.Append("Sample ").Append(s + 1).Append(" LNA ").Append(s % 2).Append("\r\n").Append(ColumnHeader()).Append(Sep);
                    sb.Append(Rows((i, j) => m_samples[chain, i, j, sample])).Append("\r\n");
                }
            }
            return sb.ToString();
        }
    }
}
