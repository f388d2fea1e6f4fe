/*
 * XML namespace constants for data contracts and services. Each service URI is built by adding a
 * path segment to Services or Licensing, so changing a base value moves every namespace built from
 * it.
 */
using System;
using System.Net.NetworkInformation;



namespace EvneNo
{
    public static class Namespaces
    {

        public const string Serialization = "http://www.productvendor.example";
        public const string Services = "http://www.productvendor.example/Services";
        public const string ImportService = Services + "/Import";
        public const string ManagementService = Services + "/Management";
        public const string ConsoleServices = Services + "/Console";
        public const string Licensing = Services + "/Licensing";

        public const string LicensingClient = Licensing + "/Client";
        public const string LicensingAdmin = Licensing + "/Admin";
        public const string LicensingWeb = Licensing + "/Web";

    }
}
