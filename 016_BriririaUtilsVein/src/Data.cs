/*
 * Shared constants and plain structs for the vein utilities: byte widths that Utils adds up into
 * offsets within a fixed-size package, plus numeric codes for services, service states and event
 * results, and Vietnamese display names for the states.
 */
using System;

namespace Bririria.Utils.Vein
{
    public class Data
    {

        public struct Service
        {
            public string DisplayName;
            public string Code;
            public string Version;
            public string Description;
            public int status;
            public int port;
            public string ip;
            public int option;
            public string SiteName;
        };
        /// <summary>
        /// Widths in bytes, laid out in declaration order: service code at 0, software code at 1,
        /// username at 11, reserve at 84, right template at 184 and left at 2652, so both templates
        /// end at 5120 inside the 5184-byte package.
        /// </summary>
        public const int SERVICE_CODE_LENGTH = 1;
        public const int SOFTWARE_CODE_LENGTH = 10;
        public const int USERNAME_LENGTH = 73;
        public const int RESERVE_LENGTH = 100;
        public const int VEINDATA_LENGTH = 5000;
        public const int PALMVEIN_LENGTH = 2468;
        public const int VEIN_DATA_PACKAGE_LENGTH = 5184;

        /// <summary>
        /// In-memory form of a package before serialization; Utils.CreatePackge fills either
        /// VeinData or the VeinRight/VeinLeft pair and never sets Reserve.
        /// </summary>
        public struct VEIN_DATA_PACKAGE
        {
            public Byte Service_Code;
            public string Software_Code;
            public string Username;
            public string Reserve;
            public Byte[] VeinData;
            public byte[] VeinRight; 
            public byte[] VeinLeft;
        };

        /// <summary>
        /// Service indices run from 0 to 5, so NUMBER_OF_SERVICE equals their count.
        /// </summary>
        public static int WEB_SERVICE = 0;
        public static int ENROLL_SERVICE = 1;
        public static int VERIFY_SERVICE = 2;
         public static int VERYFY_TTLNH_SERVICE = 3;
         public static int VERYFY_BTDT_SERVICE = 4;
         public static int VERYFY_KTGD_SERVICE = 5;
        public static int NUMBER_OF_SERVICE = 6;
        public static int SERVICE_STOPED = 0;
        public static int SERVICE_RUNNING = 1;
        public static int SERVICE_PAUSED = 2;
        public static int SERVICE_VERIFY_RUNNING = 4;
        public static int SERVICE_VERIFY_STOPED = 3;
        public static int SERVICE_STARTING = 5;
        public static int SERVICE_STOPPING = 6;
        public static int SERVICE_PAUSING = 7;

        public static string STATUSNAME_RUNNING = "Đang chạy";
        public static string STATUSNAME_STOPED = "Dừng";
        public static string STATUSNAME_PAUSED = "Tạm dừng";
        public static string STATUSNAME_STARTING = "Đang khởi động";
        public static string STATUSNAME_STOPPING = "Đang dừng";
        public static string STATUSNAME_PAUSING = "Đang tạm dừng";

        public static string EVENT_TYPE_ENROLL = "001";
        public static string EVENT_TYPE_VERIFY = "002";
        public static string EVENT_TYPE_SYSTEM = "003";

        public static int EVENT_RESULT_SUCCESSFULL = 0;
        public static int EVENT_RESULT_FAILURE = 1;
    }
}
