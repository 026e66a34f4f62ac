/*
 * Converts between two forms of a drug tag identifier: a 24-digit hex EPC and a readable tag id of
 * the form name-station-number. Both forms are checked against the DrugTypes table over the given
 * connection. LoadTagIdManager picks the form by testing IsEPC and then IsTagId, and ParseEPC or
 * ParseTagId fills the segment fields and builds the other form. Inside the EPC, the drug name is
 * six base-40 characters packed into eight hex digits by EncodeNarcName6 and unpacked by
 * DecodeNarcNameHex. Each parse issues several SQL lookups, and these throw when a name has no
 * row.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Text;

namespace ZenteBex.TagIdManager
{
    public class TagIdManager
    {

        /// <summary>
        /// This is the base-40 digit alphabet: a character's index is its digit value, 0 to 39.
        /// Three characters fit in one 16-bit half because 40^3 = 64000, which is below 65536.
        /// </summary>
        private readonly char[] _chars = new char[] { '0', '1', '2', '3', '4', '5', '6', '7', '8', '9', 'A', 'B', 'C', 'D', 'E', 'F', 'G', 'H', 'I', 'J', 'K', 'L', 'M', 'N', 'O', 'P', 'Q', 'R', 'S', 'T', 'U', 'V', 'W', 'X', 'Y', 'Z', '*', '#', '$', '!' };

        private string _epc;

        private string _tagid;

        private string _header;

        private string _narcname_hex;

        private string _uuid_hex;

        private string _stationid_hex;

        private string _narcid_hex;

        private string _narcname;

        private int _narcname_id;

        private DorteTia.LightODBC.ADOConnection _db;

        /// <summary>
        /// This header is written only into EPCs built from a tag id. An EPC being parsed keeps its
        /// own first 8 digits in _header.
        /// </summary>
        private string _CompxHeader = "C0DEA1AB";

        public string EPC
        {
            get { return _epc; }
        }

        public string TagId
        {
            get { return _tagid; }
        }

        public string Header
        {
            get { return _header; }
        }

        public string CompxHeader
        {
            get { return _CompxHeader; }
        }

        public string NarcNameHex
        {
            get { return _narcname_hex; }
        }

        public string NarcName
        {
            get { return _narcname; }
        }

        public int NarcNameId
        {
            get { return _narcname_id; }
        }

        public string UuidHex
        {
            get { return _uuid_hex; }
        }

        public string StationIdHex
        {
            get { return _stationid_hex; }
        }

        public string NarcIdHex
        {
            get { return _narcid_hex; }
        }

        public TagIdManager()
        {

        }
        public TagIdManager(string str, ref DorteTia.LightODBC.ADOConnection db)
        {
            try
            {
                // The connection must be set before loading, because both validation and parsing
                // query DrugTypes through _db.
                this._db = db;
                LoadTagIdManager(str);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                throw;
            }
        }
        public int GetDrugTypeId()
        {
            // This looks the id up again by name, returning the same DrugTypes ID column that the
            // parse methods store in NarcNameId. It throws if the name has no row.
            return modSql.GetSqlScalar("SELECT ID FROM DrugTypes WHERE NarcName = '" + modSql.SqlQuote(NarcName) + "'", _db);
        }
        public void LoadTagIdManager(string str)
        {
            // The EPC form is tested first. A string that fails both tests, including one whose
            // name has no DrugTypes row, raises FormatException.
            if (IsEPC(str))
            {
                this.ParseEPC(str);
            }
            else if (IsTagId(str))
            {
                this.ParseTagId(str);
            }
            else
            {
                throw new FormatException("Invalid Id in TagIdManager instantiation: " + str);
            }
        }
        private bool IsTagId(string str)
        {
            try
            {
                string[] parts = Strings.Split(str, "-", -1, CompareMethod.Binary);
                if (parts.Length != 3)
                {
                    return false;
                }
                if (parts[0].Length < 3)
                {
                    return false;
                }
                int stationId = int.Parse(parts[1]);
                int narcId = int.Parse(parts[2]);
                // The result is discarded; the query only checks that the name exists.
                // GetSqlString throws when there is no row, and the catch below turns that into
                // false.
                modSql.GetSqlString("SELECT NarcName6 FROM DrugTypes WHERE NarcName = '" + modSql.SqlQuote(parts[0]) + "'", _db);
                // Station ids must fit in two hex digits and item ids in six, matching the X2 and
                // X6 formats used in ParseTagId.
                if ((stationId < 1) | (stationId > 0xff))
                {
                    return false;
                }
                if ((narcId < 1) | (narcId > 0xffffff))
                {
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
                return false;
            }
        }
        private bool IsEPC(string str)
        {
            // The 24 digits are 8 header + 8 packed name + 2 station + 6 item.
            if (str.Length != 0x18)
            {
                return false;
            }
            string hex = str;
            int lastIndex = hex.Length - 1;
            for (int i = 0; i <= lastIndex; i = checked(i + 1))
            {
                if (!LikeOperator.LikeString(Conversions.ToString(hex[i]), "[0-9A-Fa-f]", CompareMethod.Binary))
                {
                    return false;
                }
            }
            // Digits 8 to 15 hold the packed name. Its decoded, lowercased form must match a
            // NarcName6 row, or the string is not treated as an EPC.
            string narcName6 = Strings.LCase(this.DecodeNarcNameHex(str.Substring(8, 8)));
            try
            {
                modSql.GetSqlString("SELECT NarcName FROM DrugTypes WHERE NarcName6 = '" + narcName6 + "'", _db);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
                return false;
            }
            return true;
        }
        private void BuildEpc()
        {
            StringBuilder builder = new StringBuilder();
            builder.Append(this._header).Append(this._narcname_hex).Append(this._stationid_hex).Append(this._narcid_hex);
            // The length check catches any segment that is null or the wrong width, since the
            // segments must be exactly 8, 8, 2 and 6 digits.
            if (builder.Length != 0x18)
            {
                throw new NotSupportedException("Parameters necessary to build an EPC are missing or malformed in EpcManager.");
            }
            this._epc = builder.ToString();
        }
        private void BuildTagId()
        {
            StringBuilder builder = new StringBuilder();
            // The hex segments are converted back to decimal; for example, station 05 and item
            // 00012C give NAME-5-300.
            builder.Append(this.NarcName).Append("-").Append(Convert.ToInt32(this._stationid_hex, 0x10)).Append("-").Append(Convert.ToInt32(this._narcid_hex, 0x10));
            this._tagid = builder.ToString();
        }
        private void ParseEPC(string epc)
        {
            if (!this.IsEPC(epc))
            {
                throw new NotSupportedException("Tag EPC is malformed. Must be 24 characters in length.");
            }
            this._epc = epc;
            this._header = this._epc.Substring(0, 8);
            this._narcname_hex = this._epc.Substring(8, 8);
            this._uuid_hex = this._epc.Substring(0x10, 8);
            this._stationid_hex = this._uuid_hex.Substring(0, 2);
            this._narcid_hex = this._uuid_hex.Substring(2);
            // Name and id are fetched by the decoded name, so NarcName holds the table's spelling
            // rather than text taken from the EPC.
            this._narcname = modSql.GetSqlString("SELECT NarcName FROM DrugTypes WHERE NarcName6 = '" + this.DecodeNarcNameHex(_narcname_hex) + "'", _db);
            this._narcname_id = modSql.GetSqlScalar("SELECT ID FROM DrugTypes WHERE NarcName6 = '" + this.DecodeNarcNameHex(_narcname_hex) + "'", _db);
            this.BuildTagId();
        }
        private void ParseTagId(string str)
        {
            int stationId;
            int narcId;
            string[] parts = Strings.Split(str, "-", -1, CompareMethod.Binary);
            // Ranges are not checked here, because LoadTagIdManager only calls this after IsTagId
            // has passed them.
            if ((parts.Length != 3) || ((parts[0].Length < 3) || (!int.TryParse(parts[1], out stationId) || !int.TryParse(parts[2], out narcId))))
            {
                throw new NotSupportedException("Invalid Tag ID: " + str);
            }
            string narcName6 = modSql.GetSqlString("SELECT NarcName6 FROM DrugTypes WHERE NarcName = '" + modSql.SqlQuote(parts[0]) + "'", _db);
            this._header = CompxHeader;
            this._narcname_hex = this.EncodeNarcName6(narcName6);
            // For example, station 5 and item 300 give 05 and 00012C, so UuidHex becomes 0500012C.
            this._stationid_hex = stationId.ToString("X2");
            this._narcid_hex = narcId.ToString("X6");
            this._uuid_hex = this._stationid_hex + this._narcid_hex;
            this._narcname_id = modSql.GetSqlScalar("SELECT ID FROM DrugTypes WHERE NarcName = '" + modSql.SqlQuote(parts[0]) + "'", _db);
            string narcName = modSql.GetSqlString("SELECT NarcName FROM DrugTypes WHERE NarcName = '" + modSql.SqlQuote(parts[0]) + "'", _db);
            this._narcname = narcName;
            // The tag id is rebuilt with the name as stored in DrugTypes, while the numeric parts
            // are kept exactly as typed.
            parts[0] = narcName;
            this._tagid = Strings.Join(parts, "-");
            this.BuildEpc();
        }


        /// <summary>
        /// Only the first 6 characters are used, and a shorter name makes Substring throw. For
        /// example, ABCDEF gives digits 10,11,12 and 13,14,15. Then (10*40+11)*40+12 = 16452 =
        /// 0x4044 and (13*40+14)*40+15 = 21375 = 0x537F, so the result is 4044537F.
        /// </summary>
        public string EncodeNarcName6(string narcname)
        {
            string w = narcname;
            return (checked((uint)((((unchecked(this.Lookup(w, 0) * 40) + this.Lookup(w, 1)) * 40) + this.Lookup(w, 2)) * 65536 + (((this.Lookup(w, 3) * 40) + this.Lookup(w, 4)) * 40) + this.Lookup(w, 5)))).ToString("X8");
        }

        public string DecodeNarcNameHex(string str)
        {
            string result;
            try
            {
                // Each 16-bit half decodes to three characters: 4044537F splits into 16452 and
                // 21375, which give ABC and DEF. Any parse failure returns UNKNWN instead of
                // throwing.
                uint value = Convert.ToUInt32(str, 0x10);
                string low;
                ushort part = checked((ushort)((value >> 0x10) & 0xffff));
                string high = this.NumberToBase40String(ref part);
                part = checked((ushort)(value & 0xffff));
                low = this.NumberToBase40String(ref part);
                result = high + low;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
                result = "UNKNWN";
            }
            return result;
        }

        private uint Lookup(string w, short n)
        {
            // Lowercase letters are uppercased first, so they encode like their capitals.
            int index = Array.IndexOf<char>(this._chars, Conversions.ToChar(w.Substring(n, 1).ToUpper()));
            if (index >= 0)
            {
                return checked((uint)index);
            }
            // Characters outside the alphabet encode as 39, the last symbol, so they decode as
            // that symbol rather than failing.
            return checked((uint)(unchecked(this._chars.Length) - 1));
        }

        private string NumberToBase40String(ref ushort w)
        {
            string str = "";
            ushort digit;
            ushort count = 0;
            // The loop emits exactly three digits, most significant first, and pads with '0'. For
            // example, 10 becomes 00A.
            do
            {
                digit = checked((ushort)(w % 40));
                w = checked((ushort)Math.Floor(w / 40d));
                str = Conversions.ToString(this._chars[digit]) + str;
                count = checked((ushort)(count + 1));
            }
            while (count <= 2);
            return str;
        }
    }
}
