/*
 * Wraps two web-service calls for core instructions: a PUT whose JSON body is the instruction, and
 * a GET by core id, both deserializing the JSON reply.
 */
using SelvoNia;
using System;
using System.Collections.Generic;

namespace GallaLia
{
    public static class CoreInstructionFunctions
    {
        public static Dictionary<string, string> AddCoreInstruction(NetworkInfo networkInfo, CoreInstruction coreInstruction)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "PUT", "AddCoreInstruction", true);
            // Must run before the response is read; it swaps the zero content length for the
            // body's byte count.
            Helpers.WriteToWebRequest(httpWebRequest, coreInstruction);
            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        public static IEnumerable<CoreInstruction> GetCoreInstructions(NetworkInfo networkInfo, Guid coreId)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", $"GetCoreInstructions/{coreId}", true);
            return Helpers.RunWebRequest<IEnumerable<CoreInstruction>>(httpWebRequest);
        }
    }
}
