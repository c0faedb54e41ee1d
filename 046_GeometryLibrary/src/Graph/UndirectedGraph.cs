/*
 * Stores a weighted undirected graph as a dictionary from each node to a dictionary of its
 * neighbours and edge weights. Every edge is written in both directions, so lookups from either
 * end agree. Node identity follows the key type's Equals and GetHashCode. Nodes must be added
 * before ConnectNodes can link them, and GetNodes and GetSuccessorsOf return the dictionaries'
 * live key collections.
 */
using System.Collections.Generic;

namespace Graph
{
    public class UndirectedGraph<ItemType>
    {
        private IDictionary<ItemType, IDictionary<ItemType, double>> edges;

        public UndirectedGraph()
        {
            edges = new Dictionary<ItemType, IDictionary<ItemType, double>>();
        }
        public UndirectedGraph(int capacity)
        {
            edges = new Dictionary<ItemType, IDictionary<ItemType, double>>(capacity);
        }
        public bool AddNode(ItemType node)
        {
            bool nodeSuccessfullyInserted = false;
            // Null nodes and nodes already present are rejected with false, and the graph stays
            // unchanged.
            if (node != null && !edges.ContainsKey(node))
            {
                edges.Add(node, new Dictionary<ItemType, double>());
                nodeSuccessfullyInserted = true;
            }

            return nodeSuccessfullyInserted;
        }
        public void Clear()
        {
            edges.Clear();
        }

        public int GetNodeCount()
        {
            return edges.Keys.Count;
        }
        public ICollection<ItemType> GetNodes()
        {
            return edges.Keys;
        }

        public bool ContainsNode(ItemType node)
        {
            return node != null && edges.ContainsKey(node);
        }

        public bool ConnectNodes(ItemType nodeA, ItemType nodeB, double weight)
        {
            bool successfullyConnected = false;

            //abort if given nodes dont exist
            if(nodeA == null || nodeB == null || !edges.ContainsKey(nodeA) || !edges.ContainsKey(nodeB) || weight < 0)
            {
                // Negative weights are refused too, so every stored weight is at least 0.
                return false;
            }

            IDictionary<ItemType, double> connectedNodes = edges[nodeA];
            // An existing edge is not overwritten: the call returns false and the first weight
            // stays. Both directions are written together, so checking nodeA's side is enough.
            if (!connectedNodes.ContainsKey(nodeB))
            {
                AddEdge(nodeA, nodeB, weight);
                AddEdge(nodeB, nodeA, weight);
                successfullyConnected = true;
            }

            return successfullyConnected;
        }

        public double GetConnWeightBetween(ItemType nodeBeg, ItemType nodeEnd)
        {
            // -1 marks a missing node or edge; ConnectNodes never stores a negative weight, so -1
            // cannot be a real weight.
            double weight = -1;

            if (nodeBeg != null && nodeEnd != null && edges.ContainsKey(nodeBeg) && edges[nodeBeg].ContainsKey(nodeEnd))
            {
                weight = edges[nodeBeg][nodeEnd];
            }
            return weight;
        }

        public ICollection<ItemType> GetSuccessorsOf(ItemType node)
        {
            if (node != null && edges.ContainsKey(node))
            {
                return edges[node].Keys;
            }
            // Null or unknown nodes give null, not an empty collection.
            return null;
        }

        private void AddEdge(ItemType sourceNode, ItemType destinationNode, double weight)
        {
            //internal function, only be called if containment between nodes is garantueed (checks are made in calling function)

            IDictionary<ItemType, double> connectedNodes = edges[sourceNode];
            connectedNodes.Add(destinationNode, weight);
        }
    }
}
