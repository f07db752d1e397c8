// A few GallaLia calls against a NorletraDataCoreAPI (the stand-in in stubs/DataCoreApi here).
using System;
using System.Linq;
using GallaLia;
using GallaLia.Company;
using GallaLia.DoorAccess;

namespace GallaLiaExample
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            // baseUrl is the first command-line argument when one is given, otherwise the loopback
            // address; the user name and password are fixed here.
            var network = new NetworkInfo
            {
                baseUrl = args.Length > 0 ? args[0] : "http://127.0.0.1:4816/",
                userName = "operator@mail.example",
                userPassword = "<password>",
            };

            Console.WriteLine("Service up: " + ClientFunctions.isUp(network));
            ClientFunctions.SetSetting(network, "SchoolName", "Northfield");
            // GetSetting's result is indexed by the same key that SetSetting wrote on the line
            // before, so both calls concern one setting.
            Console.WriteLine("SchoolName setting: " + ClientFunctions.GetSetting(network, "SchoolName")["SchoolName"]);
            CompanyFunctions.AddCompany(network, new SelvoNia.Company { Name = "Acme Builders", Enabled = true });
            // This runs after AddCompany, so the list printed can include the company just added;
            // only each Name is shown.
            Console.WriteLine("Companies: " + string.Join(", ", CompanyFunctions.GetCompanyList(network, true).Select(c => c.Name)));
            // Each door prints as its name followed by its DeviceId in brackets, for example
            // "Front (7)".
            Console.WriteLine("Doors: " + string.Join(", ", DoorAccessFunctions.GetDoors(network).Select(d => d.Name + " (" + d.DeviceId + ")")));
        }
    }
}
