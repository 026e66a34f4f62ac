/*
 * Holds static lookup tables for lock products: access types, per-lock-type user limits, reader
 * column names, latch connectors and the list of known lock products. GetByLsn and GetBySsn both
 * search LockProducts with List.Find and compare each product's Ssn to a two-character code, so
 * the list order decides which product wins when codes repeat. The tables are public readonly
 * fields, so the references stay fixed but callers can still change their contents. Test fills a
 * LockData by hand with one set of values.
 */
using System;
using System.Collections.Generic;
using IxlaLix.Product;

namespace IxlaLix.Helper
{
    public static class ProductHelper
    {
        public static void Test()
        {
            // Builds one LockData field by field. LockTypeChar "B" goes with MaxUsers and
            // MaxUsersEfi of 250, the same values the two "B" table entries hold.
            LockData product = new LockData();
            product.CanDeleteUser = true;
            product.FwCode = new List<string> { "E150" };
            product.FwFilenamePrefix = "usb";
            product.GetMemoryChip = 1;
            product.HasAlarmWarning = false;
            product.HasDisplay = false;
            product.HasLowBattProtection = false;
            product.HasNetwork = false;
            product.HasResistor = true;
            product.HasSplitter = true;
            product.IsDylan = false;
            product.IsFlexLion = false;
            product.IsHub = false;
            product.IsMetro = false;
            product.IsMultiServo = false;
            product.IsNarcId = false;
            product.IsServo = false;
            product.LockIndex = 4;
            product.LockTypeChar = "B";
            product.MA = "MA3874 0000 00";
            product.MaxLatches = 1;
            product.MaxUsers = 250;
            product.MaxUsersEfi = 250;
            product.Name = "150 Cabinet (Orig)";
            product.NameLabel = "E150";
            product.NameLatchType = "";
            product.NameLockEdit = "e150";
            product.Ssn = "31";
            product.Type = LockType.E150;
        }

        /// <summary>
        /// Takes a 16-character string and matches its fifth and sixth characters against each
        /// product's Ssn. For example, a string with "31" at index 4 finds the first product whose
        /// Ssn is "31". Any other length, or no match, gives null, and a null string throws.
        /// </summary>
        public static ILock GetByLsn(string str)
        {
            if (str.Length == 16)
            {
                // A null Ssn is compared as an empty string, so such products never match the
                // two-character substring.
                return LockProducts.Find(e => (e.Ssn ?? "") == str.Substring(4, 2));
            }
            return null;
        }

        /// <summary>
        /// Does the same search as GetByLsn, but the string must already be exactly two characters
        /// long.
        /// </summary>
        public static ILock GetBySsn(string str)
        {
            if (str.Length == 2)
            {
                return LockProducts.Find(e => (e.Ssn ?? "") == str);
            }
            return null;
        }

        /// <summary>
        /// Each Code matches one AccessTypeCode constant. BA, FC and FD have an empty CodeCsv, and
        /// AC and FD share the same Description.
        /// </summary>
        public static readonly List<AccessType> AccessTypes = new List<AccessType>
        {
            new AccessType()
            {
                Code = "AC",
                CodeCsv = "PROX",
                Description = "Proxcard\\iCLASS",
                Label = "Proxcard",
            },
            new AccessType()
            {
                Code = "AB",
                CodeCsv = "MAG",
                Description = "Magstripe",
                Label = "Magstripe",
            },
            new AccessType()
            {
                Code = "BA",
                CodeCsv = "",
                Description = "",
                Label = "CAC",
            },
            new AccessType()
            {
                Code = "EA",
                CodeCsv = "PIN",
                Description = "Pushbutton PIN",
                Label = "Pushbutton",
            },
            new AccessType()
            {
                Code = "EB",
                CodeCsv = "BAR",
                Description = "",
                Label = "Barcode",
            },
            new AccessType()
            {
                Code = "FC",
                CodeCsv = "",
                Description = "Facility Code User",
                Label = "FCUser",
            },
            new AccessType()
            {
                Code = "FD",
                CodeCsv = "",
                Description = "Proxcard\\iCLASS",
                Label = "BSC Proxcard",
            },
        };

        /// <summary>
        /// Maximum user count keyed by lock type letter. Reading a letter that is not listed
        /// through the indexer throws KeyNotFoundException.
        /// </summary>
        public static readonly Dictionary<string, int> LockTypeMaxUsers = new Dictionary<string, int>
        {
            {"A", 5000 },
            {"B", 250 },
            {"C", 3000 },
            {"S", 999 },
            {"X", 6000 },
        };

        /// <summary>
        /// Uses the same keys as LockTypeMaxUsers, and only "C" differs: 15000 here against 3000
        /// there.
        /// </summary>
        public static readonly Dictionary<string, int> LockTypeMaxUsersEfi = new Dictionary<string, int>
        {
            {"A", 5000 },
            {"B", 250 },
            {"C", 15000 },
            {"S", 999 },
            {"X", 6000 },
        };

        /// <summary>
        /// AC and FD both map to Reader_PRX. EA and FC have no entry, so look them up with
        /// TryGetValue or ContainsKey.
        /// </summary>
        public static readonly Dictionary<string, string> AccessTypeToCol = new Dictionary<string, string>
        {
            {AccessTypeCode.Ac, "Reader_PRX"},
            {AccessTypeCode.Fd, "Reader_PRX"},
            {AccessTypeCode.Ab, "Reader_MAG"},
            {AccessTypeCode.Eb, "Reader_BAR"},
            {AccessTypeCode.Ba, "Reader_XBA"},
        };

        /// <summary>
        /// Listed by Value from 6 down to 1. Resistance does not follow that order, since Deadbolt
        /// Latch has 0 and Standard Latch 470.
        /// </summary>
        public static readonly List<LatchConnector> LatchConnectors = new List<LatchConnector>
        {
            new LatchConnector()
            {
                Name = "Servo",
                ShortName = "",
                Resistance = 6190,
                Value = 6
            },
            new LatchConnector()
            {
                Name = "Light Duty Strike",
                ShortName = "LT",
                Resistance = 4700,
                Value = 5
            },
            new LatchConnector()
            {
                Name = "Medium Duty Strike",
                ShortName = "MD",
                Resistance = 2200,
                Value = 4
            },
            new LatchConnector()
            {
                Name = "Heavy Duty Strike",
                ShortName = "HV",
                Resistance = 1000,
                Value = 3
            },
            new LatchConnector()
            {
                Name = "Deadbolt Latch",
                ShortName = "DB",
                Resistance = 0,
                Value = 2
            },
            new LatchConnector()
            {
                Name = "Standard Latch",
                ShortName = "ST",
                Resistance = 470,
                Value = 1
            },
        };

        /// <summary>
        /// GetByLsn and GetBySsn search this list in order, so moving an entry changes which
        /// product is returned when two share an Ssn.
        /// </summary>
        public static readonly List<ILock> LockProducts = new List<ILock>()
        {
            new _150Series(),
            new Galletec(),
            new GalletecHub(),
            new Cabinet200_300(),
            new CabinetHub(),
            new Flex150(),
            new Flex150Digital(),
            new Flex200_300(),
            new Flex200_300Digital(),
            new Lion150(),
            new Lion200_300(),
            new MatrixTwo(),
            new NarcId(),
            new NarcIdEagle(),
            new NarcIdCsu900(),
            new New150Series(),
            new OEM150Series(),
            new OEM150SeriesNorrofen(),
            new OEM200_300(),
            new OEM6000Ixtavio(),
            new Refrigerator(),
            new DortaTro(),
            new Dravebex150(),
            new Dravebex150Digital(),
            new Dravebex2_150(),
            new Dravebex2_Adv(),
            new Dravebex2_AdvDigital(),
            new Dravebex200_300(),
        };
    }
}
